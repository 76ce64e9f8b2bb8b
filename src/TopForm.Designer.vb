<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TopForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TopForm))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetCustomerDirectoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FixDataFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SS_Main = New System.Windows.Forms.StatusStrip()
        Me.TSSL_MainLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip1.SuspendLayout()
        Me.SS_Main.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(700, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetCustomerDirectoryToolStripMenuItem, Me.FixDataFilesToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'SetCustomerDirectoryToolStripMenuItem
        '
        Me.SetCustomerDirectoryToolStripMenuItem.Name = "SetCustomerDirectoryToolStripMenuItem"
        Me.SetCustomerDirectoryToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.SetCustomerDirectoryToolStripMenuItem.Text = "Set Customer Directory"
        '
        'FixDataFilesToolStripMenuItem
        '
        Me.FixDataFilesToolStripMenuItem.Name = "FixDataFilesToolStripMenuItem"
        Me.FixDataFilesToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.FixDataFilesToolStripMenuItem.Text = "Fix Data Files"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'SS_Main
        '
        Me.SS_Main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSSL_MainLabel})
        Me.SS_Main.Location = New System.Drawing.Point(0, 26)
        Me.SS_Main.Name = "SS_Main"
        Me.SS_Main.Size = New System.Drawing.Size(700, 22)
        Me.SS_Main.TabIndex = 1
        Me.SS_Main.Text = "StatusStrip1"
        '
        'TSSL_MainLabel
        '
        Me.TSSL_MainLabel.Name = "TSSL_MainLabel"
        Me.TSSL_MainLabel.Size = New System.Drawing.Size(121, 17)
        Me.TSSL_MainLabel.Text = "ToolStripStatusLabel1"
        '
        'TopForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(700, 48)
        Me.Controls.Add(Me.SS_Main)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(716, 84)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(716, 84)
        Me.Name = "TopForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Zenrebex Report Fixer"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SS_Main.ResumeLayout(False)
        Me.SS_Main.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetCustomerDirectoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SS_Main As System.Windows.Forms.StatusStrip
    Friend WithEvents TSSL_MainLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents FixDataFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
