<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFPlot
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea6 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend6 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.绘图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.曲线图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.折线图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.合并ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BerryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BrightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BrightPastelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChocolateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EarthTonesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FireToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GrayscaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PastelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SeaGreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SemiTransparentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.line1_ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.line2_ToolStripMenuItem24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.line3_ToolStripMenuItem25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.line4_ToolStripMenuItem26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.line5_ToolStripMenuItem27 = New System.Windows.Forms.ToolStripMenuItem()
        Me.line6_ToolStripMenuItem28 = New System.Windows.Forms.ToolStripMenuItem()
        Me.line7_ToolStripMenuItem29 = New System.Windows.Forms.ToolStripMenuItem()
        Me.line8_ToolStripMenuItem30 = New System.Windows.Forms.ToolStripMenuItem()
        Me.line9_ToolStripMenuItem31 = New System.Windows.Forms.ToolStripMenuItem()
        Me.line10_ToolStripMenuItem32 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.另存为ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.隐藏值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.关闭3D显示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.设置曲线名称ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chart1
        '
        Me.Chart1.BorderlineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        ChartArea6.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        ChartArea6.Name = "sk1"
        Me.Chart1.ChartAreas.Add(ChartArea6)
        Me.Chart1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Legend6.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend6)
        Me.Chart1.Location = New System.Drawing.Point(0, 0)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.Bright
        Me.Chart1.Size = New System.Drawing.Size(642, 466)
        Me.Chart1.TabIndex = 0
        Me.Chart1.Text = "Chart1"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.绘图ToolStripMenuItem, Me.ToolStripMenuItem19, Me.合并ToolStripMenuItem, Me.颜色ToolStripMenuItem21, Me.ToolStripMenuItem21, Me.ToolStripMenuItem20, Me.另存为ToolStripMenuItem, Me.隐藏值ToolStripMenuItem, Me.关闭3D显示ToolStripMenuItem, Me.ToolStripMenuItem22, Me.设置曲线名称ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(153, 268)
        '
        '绘图ToolStripMenuItem
        '
        Me.绘图ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem6, Me.ToolStripMenuItem17, Me.曲线图ToolStripMenuItem, Me.折线图ToolStripMenuItem, Me.ToolStripMenuItem1, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem18, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.ToolStripMenuItem15, Me.ToolStripMenuItem16, Me.ToolStripMenuItem11, Me.ToolStripMenuItem2})
        Me.绘图ToolStripMenuItem.Name = "绘图ToolStripMenuItem"
        Me.绘图ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.绘图ToolStripMenuItem.Text = "绘图"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem6.Text = "饼图"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem17.Text = "点图"
        '
        '曲线图ToolStripMenuItem
        '
        Me.曲线图ToolStripMenuItem.Name = "曲线图ToolStripMenuItem"
        Me.曲线图ToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.曲线图ToolStripMenuItem.Text = "曲线图"
        '
        '折线图ToolStripMenuItem
        '
        Me.折线图ToolStripMenuItem.Name = "折线图ToolStripMenuItem"
        Me.折线图ToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.折线图ToolStripMenuItem.Text = "折线图"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem1.Text = "阶梯图"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem3.Text = "条形图"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem4.Text = "柱形图"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem5.Text = "面积图"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem7.Text = "圆环图"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem8.Text = "股价图"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem18.Text = "气泡图"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem9.Text = "范围图"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem10.Text = "雷达图"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem12.Text = "盒须图"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem13.Text = "砖型图"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem14.Text = "卡吉图"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem15.Text = "漏斗图"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem16.Text = "棱锥图"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem11.Text = "极坐标图"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem2.Text = "扫描线图"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem19.Text = "旧图"
        Me.ToolStripMenuItem19.ToolTipText = "以另一种算法来显示图形.其增加的功能可以手控线的位置."
        '
        '合并ToolStripMenuItem
        '
        Me.合并ToolStripMenuItem.Name = "合并ToolStripMenuItem"
        Me.合并ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.合并ToolStripMenuItem.Text = "合并"
        '
        '颜色ToolStripMenuItem21
        '
        Me.颜色ToolStripMenuItem21.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BerryToolStripMenuItem, Me.BrightToolStripMenuItem, Me.BrightPastelToolStripMenuItem, Me.ChocolateToolStripMenuItem, Me.EarthTonesToolStripMenuItem, Me.ExcelToolStripMenuItem, Me.FireToolStripMenuItem, Me.GrayscaleToolStripMenuItem, Me.LightToolStripMenuItem, Me.PastelToolStripMenuItem, Me.SeaGreenToolStripMenuItem, Me.SemiTransparentToolStripMenuItem})
        Me.颜色ToolStripMenuItem21.Name = "颜色ToolStripMenuItem21"
        Me.颜色ToolStripMenuItem21.Size = New System.Drawing.Size(152, 22)
        Me.颜色ToolStripMenuItem21.Text = "颜色"
        '
        'BerryToolStripMenuItem
        '
        Me.BerryToolStripMenuItem.Name = "BerryToolStripMenuItem"
        Me.BerryToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.BerryToolStripMenuItem.Text = "Berry"
        '
        'BrightToolStripMenuItem
        '
        Me.BrightToolStripMenuItem.Name = "BrightToolStripMenuItem"
        Me.BrightToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.BrightToolStripMenuItem.Text = "Bright"
        '
        'BrightPastelToolStripMenuItem
        '
        Me.BrightPastelToolStripMenuItem.Name = "BrightPastelToolStripMenuItem"
        Me.BrightPastelToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.BrightPastelToolStripMenuItem.Text = "BrightPastel"
        '
        'ChocolateToolStripMenuItem
        '
        Me.ChocolateToolStripMenuItem.Name = "ChocolateToolStripMenuItem"
        Me.ChocolateToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.ChocolateToolStripMenuItem.Text = "Chocolate"
        '
        'EarthTonesToolStripMenuItem
        '
        Me.EarthTonesToolStripMenuItem.Name = "EarthTonesToolStripMenuItem"
        Me.EarthTonesToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.EarthTonesToolStripMenuItem.Text = "EarthTones"
        '
        'ExcelToolStripMenuItem
        '
        Me.ExcelToolStripMenuItem.Name = "ExcelToolStripMenuItem"
        Me.ExcelToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.ExcelToolStripMenuItem.Text = "Excel"
        '
        'FireToolStripMenuItem
        '
        Me.FireToolStripMenuItem.Name = "FireToolStripMenuItem"
        Me.FireToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.FireToolStripMenuItem.Text = "Fire"
        '
        'GrayscaleToolStripMenuItem
        '
        Me.GrayscaleToolStripMenuItem.Name = "GrayscaleToolStripMenuItem"
        Me.GrayscaleToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.GrayscaleToolStripMenuItem.Text = "Grayscale"
        '
        'LightToolStripMenuItem
        '
        Me.LightToolStripMenuItem.Name = "LightToolStripMenuItem"
        Me.LightToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.LightToolStripMenuItem.Text = "Light"
        '
        'PastelToolStripMenuItem
        '
        Me.PastelToolStripMenuItem.Name = "PastelToolStripMenuItem"
        Me.PastelToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.PastelToolStripMenuItem.Text = "Pastel"
        '
        'SeaGreenToolStripMenuItem
        '
        Me.SeaGreenToolStripMenuItem.Name = "SeaGreenToolStripMenuItem"
        Me.SeaGreenToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.SeaGreenToolStripMenuItem.Text = "SeaGreen"
        '
        'SemiTransparentToolStripMenuItem
        '
        Me.SemiTransparentToolStripMenuItem.Name = "SemiTransparentToolStripMenuItem"
        Me.SemiTransparentToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.SemiTransparentToolStripMenuItem.Text = "SemiTransparent"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.line1_ToolStripMenuItem23, Me.line2_ToolStripMenuItem24, Me.line3_ToolStripMenuItem25, Me.line4_ToolStripMenuItem26, Me.line5_ToolStripMenuItem27, Me.line6_ToolStripMenuItem28, Me.line7_ToolStripMenuItem29, Me.line8_ToolStripMenuItem30, Me.line9_ToolStripMenuItem31, Me.line10_ToolStripMenuItem32})
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem21.Text = "线宽"
        '
        'line1_ToolStripMenuItem23
        '
        Me.line1_ToolStripMenuItem23.Name = "line1_ToolStripMenuItem23"
        Me.line1_ToolStripMenuItem23.Size = New System.Drawing.Size(88, 22)
        Me.line1_ToolStripMenuItem23.Text = "1"
        '
        'line2_ToolStripMenuItem24
        '
        Me.line2_ToolStripMenuItem24.Name = "line2_ToolStripMenuItem24"
        Me.line2_ToolStripMenuItem24.Size = New System.Drawing.Size(88, 22)
        Me.line2_ToolStripMenuItem24.Text = "2"
        '
        'line3_ToolStripMenuItem25
        '
        Me.line3_ToolStripMenuItem25.Name = "line3_ToolStripMenuItem25"
        Me.line3_ToolStripMenuItem25.Size = New System.Drawing.Size(88, 22)
        Me.line3_ToolStripMenuItem25.Text = "3"
        '
        'line4_ToolStripMenuItem26
        '
        Me.line4_ToolStripMenuItem26.Name = "line4_ToolStripMenuItem26"
        Me.line4_ToolStripMenuItem26.Size = New System.Drawing.Size(88, 22)
        Me.line4_ToolStripMenuItem26.Text = "4"
        '
        'line5_ToolStripMenuItem27
        '
        Me.line5_ToolStripMenuItem27.Name = "line5_ToolStripMenuItem27"
        Me.line5_ToolStripMenuItem27.Size = New System.Drawing.Size(88, 22)
        Me.line5_ToolStripMenuItem27.Text = "5"
        '
        'line6_ToolStripMenuItem28
        '
        Me.line6_ToolStripMenuItem28.Name = "line6_ToolStripMenuItem28"
        Me.line6_ToolStripMenuItem28.Size = New System.Drawing.Size(88, 22)
        Me.line6_ToolStripMenuItem28.Text = "6"
        '
        'line7_ToolStripMenuItem29
        '
        Me.line7_ToolStripMenuItem29.Name = "line7_ToolStripMenuItem29"
        Me.line7_ToolStripMenuItem29.Size = New System.Drawing.Size(88, 22)
        Me.line7_ToolStripMenuItem29.Text = "7"
        '
        'line8_ToolStripMenuItem30
        '
        Me.line8_ToolStripMenuItem30.Name = "line8_ToolStripMenuItem30"
        Me.line8_ToolStripMenuItem30.Size = New System.Drawing.Size(88, 22)
        Me.line8_ToolStripMenuItem30.Text = "8"
        '
        'line9_ToolStripMenuItem31
        '
        Me.line9_ToolStripMenuItem31.Name = "line9_ToolStripMenuItem31"
        Me.line9_ToolStripMenuItem31.Size = New System.Drawing.Size(88, 22)
        Me.line9_ToolStripMenuItem31.Text = "9"
        '
        'line10_ToolStripMenuItem32
        '
        Me.line10_ToolStripMenuItem32.Name = "line10_ToolStripMenuItem32"
        Me.line10_ToolStripMenuItem32.Size = New System.Drawing.Size(88, 22)
        Me.line10_ToolStripMenuItem32.Text = "10"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem20.Text = "背景"
        '
        '另存为ToolStripMenuItem
        '
        Me.另存为ToolStripMenuItem.Name = "另存为ToolStripMenuItem"
        Me.另存为ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.另存为ToolStripMenuItem.Text = "另存为"
        '
        '隐藏值ToolStripMenuItem
        '
        Me.隐藏值ToolStripMenuItem.Name = "隐藏值ToolStripMenuItem"
        Me.隐藏值ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.隐藏值ToolStripMenuItem.Text = "显示值"
        '
        '关闭3D显示ToolStripMenuItem
        '
        Me.关闭3D显示ToolStripMenuItem.Name = "关闭3D显示ToolStripMenuItem"
        Me.关闭3D显示ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.关闭3D显示ToolStripMenuItem.Text = "开启3D显示"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem22.Text = "隐藏网格线"
        '
        '设置曲线名称ToolStripMenuItem
        '
        Me.设置曲线名称ToolStripMenuItem.Name = "设置曲线名称ToolStripMenuItem"
        Me.设置曲线名称ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.设置曲线名称ToolStripMenuItem.Text = "设置曲线名称"
        Me.设置曲线名称ToolStripMenuItem.ToolTipText = "每个名称|分隔"
        '
        'FormFPlot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(642, 466)
        Me.Controls.Add(Me.Chart1)
        Me.Name = "FormFPlot"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "数据视图"
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 绘图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 另存为ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 曲线图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 折线图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 合并ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BerryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BrightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BrightPastelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChocolateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EarthTonesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FireToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GrayscaleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PastelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeaGreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SemiTransparentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents line1_ToolStripMenuItem23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents line2_ToolStripMenuItem24 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents line3_ToolStripMenuItem25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents line4_ToolStripMenuItem26 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents line5_ToolStripMenuItem27 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents line6_ToolStripMenuItem28 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents line7_ToolStripMenuItem29 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents line8_ToolStripMenuItem30 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents line9_ToolStripMenuItem31 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents line10_ToolStripMenuItem32 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 隐藏值ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 关闭3D显示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 设置曲线名称ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem22 As System.Windows.Forms.ToolStripMenuItem
End Class
