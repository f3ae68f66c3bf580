' A Windows Forms window whose controls include two rich text boxes, a tab page, a context menu
' with edit commands, and menu items, all declared WithEvents so that Handles clauses elsewhere in
' the partial class can attach to them. The class also keeps three pieces of state: a one-slot
' Matrix array, a two-by-one string table and an Ans string that starts as "0". The constructor
' runs InitializeComponent before anything else. Dispose releases the components container and
' then the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these are WithEvents, assigning a different object to a field moves its
    ''' Handles-bound handlers to that object.
    ''' </summary>
    Friend WithEvents 求行列式ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents ContextMenuStrip13 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 粘贴ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 复制ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 撤销ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存全部变量ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空全部变量ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RichTextBox2 As System.Windows.Forms.RichTextBox
    Friend WithEvents 窗口置前ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 在线科学计算ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 数的帝国ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WolframToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 关于本程序ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 查看变量ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 关于本程序ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' VB array bounds are inclusive, so (0) gives exactly one element, at index 0.
    ''' </summary>
    Dim Math1(0) As Matrix
    ''' <summary>
    ''' The bounds (1, 0) give two rows and one column.
    ''' </summary>
    Dim SymsMath(1, 0) As String
    ''' <summary>
    ''' Held as a string rather than a number, so it starts as the text "0".
    ''' </summary>
    Dim Ans As String = "0"

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components can be Nothing, so it is checked first, and it is disposed only on an
            ' explicit Dispose call.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base form is still disposed even if disposing the container
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
