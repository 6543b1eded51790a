<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Start
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.UpdateToolStrip = New System.Windows.Forms.ToolStripMenuItem()
        Me.LicenseToolStripMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txbFilename = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.txbStatus = New System.Windows.Forms.TextBox()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblPeriod = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.statusStart = New System.Windows.Forms.ToolStripStatusLabel()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menu_select_analyse = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.menu_new_file = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpdateToolStrip, Me.LicenseToolStripMenu, Me.AboutToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.UpdateToolStrip.Name = "UpdateToolStrip"
        Me.UpdateToolStrip.Text = "Check for Updates"
        Me.LicenseToolStripMenu.Name = "LicenseToolStripMenu"
        Me.LicenseToolStripMenu.Text = "License"
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Input File"
        '
        'txbFilename
        '
        Me.txbFilename.Location = New System.Drawing.Point(12, 56)
        Me.txbFilename.Name = "txbFilename"
        Me.txbFilename.ReadOnly = True
        Me.txbFilename.Size = New System.Drawing.Size(560, 20)
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 86)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(130, 28)
        Me.Button1.Text = "Select && Analyse"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(152, 86)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(130, 28)
        Me.Button4.Text = "New File"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(292, 86)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(130, 28)
        Me.Button3.Text = "Biaxial Input"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(442, 86)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(130, 28)
        Me.Button2.Text = "Close"
        '
        'txbStatus
        '
        Me.txbStatus.Location = New System.Drawing.Point(12, 124)
        Me.txbStatus.Multiline = True
        Me.txbStatus.Name = "txbStatus"
        Me.txbStatus.ReadOnly = True
        Me.txbStatus.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txbStatus.Size = New System.Drawing.Size(560, 220)
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(12, 354)
        Me.lblVersion.Name = "lblVersion"
        '
        'lblPeriod
        '
        Me.lblPeriod.AutoSize = True
        Me.lblPeriod.Location = New System.Drawing.Point(152, 354)
        Me.lblPeriod.Name = "lblPeriod"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(12, 376)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Text = "structassist.example"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(292, 376)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Text = "support@structassist.example"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusStart})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.statusStart.Name = "statusStart"
        Me.statusStart.Text = "Ready"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Input files (*.xlsm;*.xlsx;*.xls;*.txt)|*.xlsm;*.xlsx;*.xls;*.txt"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menu_select_analyse, Me.menu_new_file})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.menu_select_analyse.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3})
        Me.menu_select_analyse.Name = "menu_select_analyse"
        Me.menu_select_analyse.Text = "Select && Analyse"
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Text = "Select && Analyse"
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Text = "Open Only"
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Text = "Analyse && Close"
        Me.menu_new_file.Name = "menu_new_file"
        Me.menu_new_file.Text = "New File"
        '
        'Start
        '
        Me.AllowDrop = True
        Me.ClientSize = New System.Drawing.Size(584, 420)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txbFilename)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.txbStatus)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblPeriod)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Start"
        Me.Text = My.Settings.App_Name
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LicenseToolStripMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
End Class
