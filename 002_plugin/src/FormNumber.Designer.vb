Partial Class FormNumber
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。   
    '不要使用代码编辑器修改它。

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormNumber))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.RichTextBox_math1 = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip11 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.粘贴ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.复制ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.全选ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.求行列式ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存全部变量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空全部变量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.在线科学计算ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.数的帝国ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WolframToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.关于本程序ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RichTextBox2 = New System.Windows.Forms.RichTextBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.RichTextBox_express = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip13 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.粘贴ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.复制ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.撤销ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.全选ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.窗口置前ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.查看变量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.自动换行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.关于本程序ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControl1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.ContextMenuStrip11.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.ContextMenuStrip13.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(2, 2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = New System.Drawing.Point(0, 0)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(740, 514)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.RichTextBox_math1)
        Me.TabPage4.Controls.Add(Me.RichTextBox2)
        Me.TabPage4.Location = New System.Drawing.Point(4, 21)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(732, 489)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "矩阵运算"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'RichTextBox_math1
        '
        Me.RichTextBox_math1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_math1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_math1.ContextMenuStrip = Me.ContextMenuStrip11
        Me.RichTextBox_math1.Location = New System.Drawing.Point(31, 6)
        Me.RichTextBox_math1.Name = "RichTextBox_math1"
        Me.RichTextBox_math1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RichTextBox_math1.Size = New System.Drawing.Size(697, 480)
        Me.RichTextBox_math1.TabIndex = 4
        Me.RichTextBox_math1.Text = ""
        '
        'ContextMenuStrip11
        '
        Me.ContextMenuStrip11.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.粘贴ToolStripMenuItem10, Me.复制ToolStripMenuItem10, Me.剪切ToolStripMenuItem10, Me.全选ToolStripMenuItem10, Me.清空ToolStripMenuItem10, Me.ToolStripMenuItem1, Me.ToolStripMenuItem9, Me.ToolStripSeparator1, Me.ToolStripMenuItem10, Me.ToolStripMenuItem4, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem6, Me.ToolStripMenuItem5, Me.ToolStripMenuItem8, Me.求行列式ToolStripMenuItem, Me.保存全部变量ToolStripMenuItem, Me.清空全部变量ToolStripMenuItem, Me.ToolStripMenuItem7, Me.在线科学计算ToolStripMenuItem, Me.关于本程序ToolStripMenuItem})
        Me.ContextMenuStrip11.Name = "ContextMenuStrip11"
        Me.ContextMenuStrip11.Size = New System.Drawing.Size(155, 434)
        '
        '粘贴ToolStripMenuItem10
        '
        Me.粘贴ToolStripMenuItem10.Name = "粘贴ToolStripMenuItem10"
        Me.粘贴ToolStripMenuItem10.Size = New System.Drawing.Size(154, 22)
        Me.粘贴ToolStripMenuItem10.Text = "粘贴"
        '
        '复制ToolStripMenuItem10
        '
        Me.复制ToolStripMenuItem10.Name = "复制ToolStripMenuItem10"
        Me.复制ToolStripMenuItem10.Size = New System.Drawing.Size(154, 22)
        Me.复制ToolStripMenuItem10.Text = "复制"
        '
        '剪切ToolStripMenuItem10
        '
        Me.剪切ToolStripMenuItem10.Name = "剪切ToolStripMenuItem10"
        Me.剪切ToolStripMenuItem10.Size = New System.Drawing.Size(154, 22)
        Me.剪切ToolStripMenuItem10.Text = "剪切"
        '
        '全选ToolStripMenuItem10
        '
        Me.全选ToolStripMenuItem10.Name = "全选ToolStripMenuItem10"
        Me.全选ToolStripMenuItem10.Size = New System.Drawing.Size(154, 22)
        Me.全选ToolStripMenuItem10.Text = "全选"
        '
        '清空ToolStripMenuItem10
        '
        Me.清空ToolStripMenuItem10.Name = "清空ToolStripMenuItem10"
        Me.清空ToolStripMenuItem10.Size = New System.Drawing.Size(154, 22)
        Me.清空ToolStripMenuItem10.Text = "清空"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItem1.Text = "撤销"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItem9.Text = "查找"
        Me.ToolStripMenuItem9.ToolTipText = "搜寻相关函数关键字."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(151, 6)
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItem10.Text = "命令帮助"
        Me.ToolStripMenuItem10.ToolTipText = "打开帮助文本"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItem4.Text = "加载数据"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItem2.Text = "保存所选"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItem3.Text = "保存全屏"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItem6.Text = "文本长度"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItem5.Text = "窗口置前"
        Me.ToolStripMenuItem5.ToolTipText = "窗口置前:就是让窗口一直保持在最前面."
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItem8.Text = "自动换行"
        Me.ToolStripMenuItem8.ToolTipText = "自动换行:表示当文本某一行长度超过一" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "定数量时,输入窗口将显示水平滚动条！"
        '
        '求行列式ToolStripMenuItem
        '
        Me.求行列式ToolStripMenuItem.Name = "求行列式ToolStripMenuItem"
        Me.求行列式ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.求行列式ToolStripMenuItem.Text = "显示所有变量"
        '
        '保存全部变量ToolStripMenuItem
        '
        Me.保存全部变量ToolStripMenuItem.Name = "保存全部变量ToolStripMenuItem"
        Me.保存全部变量ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.保存全部变量ToolStripMenuItem.Text = "保存全部变量"
        '
        '清空全部变量ToolStripMenuItem
        '
        Me.清空全部变量ToolStripMenuItem.Name = "清空全部变量ToolStripMenuItem"
        Me.清空全部变量ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.清空全部变量ToolStripMenuItem.Text = "清空全部变量"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(151, 6)
        '
        '在线科学计算ToolStripMenuItem
        '
        Me.在线科学计算ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.数的帝国ToolStripMenuItem, Me.WolframToolStripMenuItem})
        Me.在线科学计算ToolStripMenuItem.Name = "在线科学计算ToolStripMenuItem"
        Me.在线科学计算ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.在线科学计算ToolStripMenuItem.Text = "在线科学计算"
        Me.在线科学计算ToolStripMenuItem.ToolTipText = "在线的数值计算的网站."
        '
        '数的帝国ToolStripMenuItem
        '
        Me.数的帝国ToolStripMenuItem.Name = "数的帝国ToolStripMenuItem"
        Me.数的帝国ToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.数的帝国ToolStripMenuItem.Text = "数的帝国"
        Me.数的帝国ToolStripMenuItem.ToolTipText = "1、访问这个网站必须安装宽带" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2、网站提供中文界面"
        '
        'WolframToolStripMenuItem
        '
        Me.WolframToolStripMenuItem.Name = "WolframToolStripMenuItem"
        Me.WolframToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.WolframToolStripMenuItem.Text = "Wolfram Mathematica"
        Me.WolframToolStripMenuItem.ToolTipText = "1、这是一款国外的软件提供的在线数据测试计算的网址.你访问时需要宽带才能访问." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2、网站全英文的" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3、其不定积分的结果个人感觉" & _
            "比Matlab更强大"
        '
        '关于本程序ToolStripMenuItem
        '
        Me.关于本程序ToolStripMenuItem.Name = "关于本程序ToolStripMenuItem"
        Me.关于本程序ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.关于本程序ToolStripMenuItem.Text = "关于本程序……"
        '
        'RichTextBox2
        '
        Me.RichTextBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox2.BackColor = System.Drawing.SystemColors.MenuBar
        Me.RichTextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox2.Enabled = False
        Me.RichTextBox2.ForeColor = System.Drawing.Color.Red
        Me.RichTextBox2.Location = New System.Drawing.Point(0, 6)
        Me.RichTextBox2.Name = "RichTextBox2"
        Me.RichTextBox2.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichTextBox2.Size = New System.Drawing.Size(31, 480)
        Me.RichTextBox2.TabIndex = 3
        Me.RichTextBox2.Text = "  →"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.RichTextBox1)
        Me.TabPage5.Controls.Add(Me.RichTextBox_express)
        Me.TabPage5.Location = New System.Drawing.Point(4, 21)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(732, 489)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "复数运算"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox1.BackColor = System.Drawing.SystemColors.MenuBar
        Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox1.Enabled = False
        Me.RichTextBox1.ForeColor = System.Drawing.Color.Red
        Me.RichTextBox1.Location = New System.Drawing.Point(0, 6)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichTextBox1.Size = New System.Drawing.Size(31, 480)
        Me.RichTextBox1.TabIndex = 3
        Me.RichTextBox1.Text = "  →"
        '
        'RichTextBox_express
        '
        Me.RichTextBox_express.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_express.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_express.ContextMenuStrip = Me.ContextMenuStrip13
        Me.RichTextBox_express.Location = New System.Drawing.Point(31, 6)
        Me.RichTextBox_express.Name = "RichTextBox_express"
        Me.RichTextBox_express.Size = New System.Drawing.Size(697, 480)
        Me.RichTextBox_express.TabIndex = 1
        Me.RichTextBox_express.Text = ""
        '
        'ContextMenuStrip13
        '
        Me.ContextMenuStrip13.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.粘贴ToolStripMenuItem12, Me.复制ToolStripMenuItem12, Me.剪切ToolStripMenuItem12, Me.撤销ToolStripMenuItem11, Me.全选ToolStripMenuItem12, Me.清空ToolStripMenuItem12, Me.ToolStripSeparator2, Me.窗口置前ToolStripMenuItem, Me.查看变量ToolStripMenuItem, Me.ToolStripMenuItem11, Me.ToolStripMenuItem12, Me.自动换行ToolStripMenuItem, Me.关于本程序ToolStripMenuItem1})
        Me.ContextMenuStrip13.Name = "ContextMenuStrip13"
        Me.ContextMenuStrip13.Size = New System.Drawing.Size(155, 296)
        '
        '粘贴ToolStripMenuItem12
        '
        Me.粘贴ToolStripMenuItem12.Name = "粘贴ToolStripMenuItem12"
        Me.粘贴ToolStripMenuItem12.Size = New System.Drawing.Size(154, 22)
        Me.粘贴ToolStripMenuItem12.Text = "粘贴"
        '
        '复制ToolStripMenuItem12
        '
        Me.复制ToolStripMenuItem12.Name = "复制ToolStripMenuItem12"
        Me.复制ToolStripMenuItem12.Size = New System.Drawing.Size(154, 22)
        Me.复制ToolStripMenuItem12.Text = "复制"
        '
        '剪切ToolStripMenuItem12
        '
        Me.剪切ToolStripMenuItem12.Name = "剪切ToolStripMenuItem12"
        Me.剪切ToolStripMenuItem12.Size = New System.Drawing.Size(154, 22)
        Me.剪切ToolStripMenuItem12.Text = "剪切"
        '
        '撤销ToolStripMenuItem11
        '
        Me.撤销ToolStripMenuItem11.Name = "撤销ToolStripMenuItem11"
        Me.撤销ToolStripMenuItem11.Size = New System.Drawing.Size(154, 22)
        Me.撤销ToolStripMenuItem11.Text = "撤销"
        '
        '全选ToolStripMenuItem12
        '
        Me.全选ToolStripMenuItem12.Name = "全选ToolStripMenuItem12"
        Me.全选ToolStripMenuItem12.Size = New System.Drawing.Size(154, 22)
        Me.全选ToolStripMenuItem12.Text = "全选"
        '
        '清空ToolStripMenuItem12
        '
        Me.清空ToolStripMenuItem12.Name = "清空ToolStripMenuItem12"
        Me.清空ToolStripMenuItem12.Size = New System.Drawing.Size(154, 22)
        Me.清空ToolStripMenuItem12.Text = "清空"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(151, 6)
        '
        '窗口置前ToolStripMenuItem
        '
        Me.窗口置前ToolStripMenuItem.Name = "窗口置前ToolStripMenuItem"
        Me.窗口置前ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.窗口置前ToolStripMenuItem.Text = "窗口置前"
        Me.窗口置前ToolStripMenuItem.ToolTipText = "窗口置前:就是让窗口一直保持在最前面."
        '
        '查看变量ToolStripMenuItem
        '
        Me.查看变量ToolStripMenuItem.Name = "查看变量ToolStripMenuItem"
        Me.查看变量ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.查看变量ToolStripMenuItem.Text = "显示变量"
        Me.查看变量ToolStripMenuItem.ToolTipText = "显示全部可用变量"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItem11.Text = "清空变量"
        Me.ToolStripMenuItem11.ToolTipText = "删除除程序默认以外的全部变量."
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItem12.Text = "删除变量"
        Me.ToolStripMenuItem12.ToolTipText = "删除指定变量."
        '
        '自动换行ToolStripMenuItem
        '
        Me.自动换行ToolStripMenuItem.Name = "自动换行ToolStripMenuItem"
        Me.自动换行ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.自动换行ToolStripMenuItem.Text = "自动换行"
        Me.自动换行ToolStripMenuItem.ToolTipText = "自动换行:表示当文本某一行长度超过一" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "定数量时,输入窗口将显示水平滚动条！"
        '
        '关于本程序ToolStripMenuItem1
        '
        Me.关于本程序ToolStripMenuItem1.Name = "关于本程序ToolStripMenuItem1"
        Me.关于本程序ToolStripMenuItem1.Size = New System.Drawing.Size(154, 22)
        Me.关于本程序ToolStripMenuItem1.Text = "关于本程序……"
        '
        'FormNumber
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(742, 516)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "FormNumber"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "科学计算 V1.3.0.0"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.ContextMenuStrip11.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.ContextMenuStrip13.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    '所有子窗体控件
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents ContextMenuStrip11 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 粘贴ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 复制ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem

End Class
