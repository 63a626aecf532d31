<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.เมนหลกToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ลงทะเบยนToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.สงLabToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.สงLabANCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.สงLabStoolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.สงLabPAPSMEARToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.สงLabPCCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.รายงานToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.รายงานผลสงสงตรวจToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.รายงานผลANCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.รายงานผลRHTypingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.รายงานผลNCDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.รายงานผลStoolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.รายงานการสงตรวจToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.รายงานการสงตรวจแยกTestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.รายงานผลPCCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ผพฒนาToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.รายงานผลCBCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Enabled = False
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.เมนหลกToolStripMenuItem, Me.รายงานToolStripMenuItem, Me.ผพฒนาToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1389, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'เมนหลกToolStripMenuItem
        '
        Me.เมนหลกToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ลงทะเบยนToolStripMenuItem, Me.สงLabToolStripMenuItem, Me.สงLabANCToolStripMenuItem, Me.สงLabStoolToolStripMenuItem, Me.สงLabPAPSMEARToolStripMenuItem, Me.สงLabPCCToolStripMenuItem})
        Me.เมนหลกToolStripMenuItem.Name = "เมนหลกToolStripMenuItem"
        Me.เมนหลกToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
        Me.เมนหลกToolStripMenuItem.Text = "เมนูหลัก"
        '
        'ลงทะเบยนToolStripMenuItem
        '
        Me.ลงทะเบยนToolStripMenuItem.Name = "ลงทะเบยนToolStripMenuItem"
        Me.ลงทะเบยนToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.ลงทะเบยนToolStripMenuItem.Text = "ลงทะเบียน"
        '
        'สงLabToolStripMenuItem
        '
        Me.สงLabToolStripMenuItem.Name = "สงLabToolStripMenuItem"
        Me.สงLabToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.สงLabToolStripMenuItem.Text = "ส่ง Lab NCD"
        '
        'สงLabANCToolStripMenuItem
        '
        Me.สงLabANCToolStripMenuItem.Name = "สงLabANCToolStripMenuItem"
        Me.สงLabANCToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.สงLabANCToolStripMenuItem.Text = "ส่ง Lab ANC"
        '
        'สงLabStoolToolStripMenuItem
        '
        Me.สงLabStoolToolStripMenuItem.Name = "สงLabStoolToolStripMenuItem"
        Me.สงLabStoolToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.สงLabStoolToolStripMenuItem.Text = "ส่ง Lab Stool"
        '
        'สงLabPAPSMEARToolStripMenuItem
        '
        Me.สงLabPAPSMEARToolStripMenuItem.Name = "สงLabPAPSMEARToolStripMenuItem"
        Me.สงLabPAPSMEARToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.สงLabPAPSMEARToolStripMenuItem.Text = "ส่ง Lab PAP SMEAR"
        '
        'สงLabPCCToolStripMenuItem
        '
        Me.สงLabPCCToolStripMenuItem.Name = "สงLabPCCToolStripMenuItem"
        Me.สงLabPCCToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.สงLabPCCToolStripMenuItem.Text = "ส่ง Lab PCC"
        '
        'รายงานToolStripMenuItem
        '
        Me.รายงานToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.รายงานผลสงสงตรวจToolStripMenuItem, Me.รายงานผลANCToolStripMenuItem, Me.รายงานผลRHTypingToolStripMenuItem, Me.รายงานผลNCDToolStripMenuItem, Me.รายงานผลStoolToolStripMenuItem, Me.รายงานการสงตรวจToolStripMenuItem, Me.รายงานการสงตรวจแยกTestToolStripMenuItem, Me.รายงานผลPCCToolStripMenuItem, Me.รายงานผลCBCToolStripMenuItem})
        Me.รายงานToolStripMenuItem.Name = "รายงานToolStripMenuItem"
        Me.รายงานToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.รายงานToolStripMenuItem.Text = "รายงาน"
        '
        'รายงานผลสงสงตรวจToolStripMenuItem
        '
        Me.รายงานผลสงสงตรวจToolStripMenuItem.Name = "รายงานผลสงสงตรวจToolStripMenuItem"
        Me.รายงานผลสงสงตรวจToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.รายงานผลสงสงตรวจToolStripMenuItem.Text = "รายงานผลสิ่งส่งตรวจ"
        '
        'รายงานผลANCToolStripMenuItem
        '
        Me.รายงานผลANCToolStripMenuItem.Name = "รายงานผลANCToolStripMenuItem"
        Me.รายงานผลANCToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.รายงานผลANCToolStripMenuItem.Text = "รายงานผล ANC"
        '
        'รายงานผลRHTypingToolStripMenuItem
        '
        Me.รายงานผลRHTypingToolStripMenuItem.Name = "รายงานผลRHTypingToolStripMenuItem"
        Me.รายงานผลRHTypingToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.รายงานผลRHTypingToolStripMenuItem.Text = "รายงานผล ANC RH Typing"
        '
        'รายงานผลNCDToolStripMenuItem
        '
        Me.รายงานผลNCDToolStripMenuItem.Name = "รายงานผลNCDToolStripMenuItem"
        Me.รายงานผลNCDToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.รายงานผลNCDToolStripMenuItem.Text = "รายงานผล NCD"
        '
        'รายงานผลStoolToolStripMenuItem
        '
        Me.รายงานผลStoolToolStripMenuItem.Name = "รายงานผลStoolToolStripMenuItem"
        Me.รายงานผลStoolToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.รายงานผลStoolToolStripMenuItem.Text = "รายงานผล STOOL"
        '
        'รายงานการสงตรวจToolStripMenuItem
        '
        Me.รายงานการสงตรวจToolStripMenuItem.Name = "รายงานการสงตรวจToolStripMenuItem"
        Me.รายงานการสงตรวจToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.รายงานการสงตรวจToolStripMenuItem.Text = "รายงานการส่งตรวจ"
        '
        'รายงานการสงตรวจแยกTestToolStripMenuItem
        '
        Me.รายงานการสงตรวจแยกTestToolStripMenuItem.Name = "รายงานการสงตรวจแยกTestToolStripMenuItem"
        Me.รายงานการสงตรวจแยกTestToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.รายงานการสงตรวจแยกTestToolStripMenuItem.Text = "รายงานการส่งตรวจแยกTest"
        '
        'รายงานผลPCCToolStripMenuItem
        '
        Me.รายงานผลPCCToolStripMenuItem.Name = "รายงานผลPCCToolStripMenuItem"
        Me.รายงานผลPCCToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.รายงานผลPCCToolStripMenuItem.Text = "รายงานผล PCC"
        '
        'ผพฒนาToolStripMenuItem
        '
        Me.ผพฒนาToolStripMenuItem.Name = "ผพฒนาToolStripMenuItem"
        Me.ผพฒนาToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
        Me.ผพฒนาToolStripMenuItem.Text = "ผู้พัฒนา"
        '
        'รายงานผลCBCToolStripMenuItem
        '
        Me.รายงานผลCBCToolStripMenuItem.Name = "รายงานผลCBCToolStripMenuItem"
        Me.รายงานผลCBCToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.รายงานผลCBCToolStripMenuItem.Text = "รายงานผล CBC"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1389, 757)
        Me.Controls.Add(Me.MenuStrip1)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lab Smart Online (LSO)"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents เมนหลกToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ลงทะเบยนToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents สงLabToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents รายงานToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents รายงานผลสงสงตรวจToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents รายงานผลANCToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents รายงานผลNCDToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ผพฒนาToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents รายงานการสงตรวจToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents สงLabANCToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents สงLabStoolToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents รายงานผลStoolToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents รายงานการสงตรวจแยกTestToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents รายงานผลRHTypingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents สงLabPAPSMEARToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents สงLabPCCToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents รายงานผลPCCToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents รายงานผลCBCToolStripMenuItem As ToolStripMenuItem
End Class
