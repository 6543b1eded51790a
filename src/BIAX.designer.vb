Partial Class BIAX
    Inherits System.Windows.Forms.Form

    Friend WithEvents gbSelectcase As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents cmbSelectcase As ComboBox
    Friend WithEvents RadioButton8 As RadioButton
    Friend WithEvents RadioButton7 As RadioButton
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents gbUMCoptions As GroupBox
    Friend WithEvents Button10 As Button
    Friend WithEvents chbDisplay As CheckBox
    Dim P As Double
    Dim ML As Double
    Dim MT As Double
    Friend WithEvents clbDisplay_PMChartPoints As CheckedListBox
    Friend WithEvents chbPMSelectall As CheckBox
    Friend WithEvents rdbCrackIRC As RadioButton
    Friend WithEvents RadioButton9 As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents chbSaveFolder As CheckBox
    Friend WithEvents chbSaveClipboard As CheckBox
    Friend WithEvents chbSaveExcel As CheckBox
    Friend WithEvents Button2 As Button
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents StatusLabel1 As ToolStripStatusLabel
    Friend WithEvents PictureBox1 As PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BIAX))
        Me.gbSelectcase = New System.Windows.Forms.GroupBox()
        Me.cmbSelectcase = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.rdbCrackIRC = New System.Windows.Forms.RadioButton()
        Me.gbUMCoptions = New System.Windows.Forms.GroupBox()
        Me.RadioButton8 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.RadioButton7 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.chbDisplay = New System.Windows.Forms.CheckBox()
        Me.clbDisplay_PMChartPoints = New System.Windows.Forms.CheckedListBox()
        Me.chbPMSelectall = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chbSaveFolder = New System.Windows.Forms.CheckBox()
        Me.chbSaveClipboard = New System.Windows.Forms.CheckBox()
        Me.chbSaveExcel = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.gbSelectcase.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.gbUMCoptions.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbSelectcase
        '
        Me.gbSelectcase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSelectcase.Controls.Add(Me.cmbSelectcase)
        Me.gbSelectcase.Controls.Add(Me.Label1)
        Me.gbSelectcase.Location = New System.Drawing.Point(907, 340)
        Me.gbSelectcase.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbSelectcase.Name = "gbSelectcase"
        Me.gbSelectcase.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbSelectcase.Size = New System.Drawing.Size(300, 49)
        Me.gbSelectcase.TabIndex = 32
        Me.gbSelectcase.TabStop = False
        Me.gbSelectcase.Text = "Select Case"
        '
        'cmbSelectcase
        '
        Me.cmbSelectcase.FormattingEnabled = True
        Me.cmbSelectcase.Location = New System.Drawing.Point(141, 15)
        Me.cmbSelectcase.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbSelectcase.Name = "cmbSelectcase"
        Me.cmbSelectcase.Size = New System.Drawing.Size(141, 24)
        Me.cmbSelectcase.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 16)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Case No"
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.Button2)
        Me.GroupBox4.Controls.Add(Me.RadioButton9)
        Me.GroupBox4.Controls.Add(Me.rdbCrackIRC)
        Me.GroupBox4.Controls.Add(Me.gbUMCoptions)
        Me.GroupBox4.Controls.Add(Me.RadioButton4)
        Me.GroupBox4.Controls.Add(Me.RadioButton3)
        Me.GroupBox4.Controls.Add(Me.RadioButton2)
        Me.GroupBox4.Controls.Add(Me.RadioButton1)
        Me.GroupBox4.Location = New System.Drawing.Point(907, 12)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(300, 320)
        Me.GroupBox4.TabIndex = 33
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Display"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button2.Location = New System.Drawing.Point(189, 20)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(103, 31)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Re-draw"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'RadioButton9
        '
        Me.RadioButton9.AutoSize = True
        Me.RadioButton9.Location = New System.Drawing.Point(7, 49)
        Me.RadioButton9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.Size = New System.Drawing.Size(148, 20)
        Me.RadioButton9.TabIndex = 3
        Me.RadioButton9.Text = "Stress Strain Curves"
        Me.RadioButton9.UseVisualStyleBackColor = True
        '
        'rdbCrackIRC
        '
        Me.rdbCrackIRC.AutoSize = True
        Me.rdbCrackIRC.Location = New System.Drawing.Point(7, 123)
        Me.rdbCrackIRC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdbCrackIRC.Name = "rdbCrackIRC"
        Me.rdbCrackIRC.Size = New System.Drawing.Size(232, 20)
        Me.rdbCrackIRC.TabIndex = 6
        Me.rdbCrackIRC.Text = "Crack Width Check as per IRC-112"
        Me.rdbCrackIRC.UseVisualStyleBackColor = True
        '
        'gbUMCoptions
        '
        Me.gbUMCoptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbUMCoptions.Controls.Add(Me.RadioButton8)
        Me.gbUMCoptions.Controls.Add(Me.RadioButton5)
        Me.gbUMCoptions.Controls.Add(Me.RadioButton6)
        Me.gbUMCoptions.Controls.Add(Me.RadioButton7)
        Me.gbUMCoptions.Location = New System.Drawing.Point(8, 172)
        Me.gbUMCoptions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbUMCoptions.Name = "gbUMCoptions"
        Me.gbUMCoptions.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbUMCoptions.Size = New System.Drawing.Size(284, 133)
        Me.gbUMCoptions.TabIndex = 35
        Me.gbUMCoptions.TabStop = False
        Me.gbUMCoptions.Text = "UMC Output Options"
        '
        'RadioButton8
        '
        Me.RadioButton8.AutoSize = True
        Me.RadioButton8.Location = New System.Drawing.Point(12, 73)
        Me.RadioButton8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.Size = New System.Drawing.Size(86, 20)
        Me.RadioButton8.TabIndex = 10
        Me.RadioButton8.Text = "P/M Chart"
        Me.RadioButton8.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(12, 23)
        Me.RadioButton5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(96, 20)
        Me.RadioButton5.TabIndex = 8
        Me.RadioButton5.Text = "M/Mu Ratio"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(12, 48)
        Me.RadioButton6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(197, 20)
        Me.RadioButton6.TabIndex = 9
        Me.RadioButton6.Text = "(ML/MuL)^αn + (MT/MuT)^αn"
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'RadioButton7
        '
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Location = New System.Drawing.Point(12, 97)
        Me.RadioButton7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(104, 20)
        Me.RadioButton7.TabIndex = 11
        Me.RadioButton7.Text = "ML/MT Chart"
        Me.RadioButton7.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(7, 148)
        Me.RadioButton4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(222, 20)
        Me.RadioButton4.TabIndex = 7
        Me.RadioButton4.Text = "Ulimate Moment Capacity Check"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(7, 98)
        Me.RadioButton3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(261, 20)
        Me.RadioButton3.TabIndex = 5
        Me.RadioButton3.Text = "Crack Width Check as per IRS/BS-5400"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(7, 74)
        Me.RadioButton2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(107, 20)
        Me.RadioButton2.TabIndex = 4
        Me.RadioButton2.Text = "Stress Check"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(7, 25)
        Me.RadioButton1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(112, 20)
        Me.RadioButton1.TabIndex = 2
        Me.RadioButton1.Text = "Cross-Section"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button10.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button10.Location = New System.Drawing.Point(992, 565)
        Me.Button10.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(133, 31)
        Me.Button10.TabIndex = 16
        Me.Button10.Text = "Save Snapshot"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'chbDisplay
        '
        Me.chbDisplay.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbDisplay.AutoSize = True
        Me.chbDisplay.Location = New System.Drawing.Point(939, 398)
        Me.chbDisplay.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chbDisplay.Name = "chbDisplay"
        Me.chbDisplay.Size = New System.Drawing.Size(161, 20)
        Me.chbDisplay.TabIndex = 13
        Me.chbDisplay.Text = "Plot Load Case Points"
        Me.chbDisplay.UseVisualStyleBackColor = True
        '
        'clbDisplay_PMChartPoints
        '
        Me.clbDisplay_PMChartPoints.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbDisplay_PMChartPoints.CheckOnClick = True
        Me.clbDisplay_PMChartPoints.FormattingEnabled = True
        Me.clbDisplay_PMChartPoints.Location = New System.Drawing.Point(927, 398)
        Me.clbDisplay_PMChartPoints.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.clbDisplay_PMChartPoints.Name = "clbDisplay_PMChartPoints"
        Me.clbDisplay_PMChartPoints.Size = New System.Drawing.Size(105, 106)
        Me.clbDisplay_PMChartPoints.TabIndex = 14
        Me.clbDisplay_PMChartPoints.ThreeDCheckBoxes = True
        Me.clbDisplay_PMChartPoints.Visible = False
        '
        'chbPMSelectall
        '
        Me.chbPMSelectall.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbPMSelectall.AutoSize = True
        Me.chbPMSelectall.Location = New System.Drawing.Point(935, 521)
        Me.chbPMSelectall.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chbPMSelectall.Name = "chbPMSelectall"
        Me.chbPMSelectall.Size = New System.Drawing.Size(85, 20)
        Me.chbPMSelectall.TabIndex = 15
        Me.chbPMSelectall.Text = "Select All"
        Me.chbPMSelectall.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chbSaveFolder)
        Me.GroupBox1.Controls.Add(Me.chbSaveClipboard)
        Me.GroupBox1.Controls.Add(Me.chbSaveExcel)
        Me.GroupBox1.Location = New System.Drawing.Point(907, 607)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(300, 103)
        Me.GroupBox1.TabIndex = 45
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Snapshot Options"
        '
        'chbSaveFolder
        '
        Me.chbSaveFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbSaveFolder.AutoSize = True
        Me.chbSaveFolder.Checked = True
        Me.chbSaveFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbSaveFolder.Location = New System.Drawing.Point(16, 48)
        Me.chbSaveFolder.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chbSaveFolder.Name = "chbSaveFolder"
        Me.chbSaveFolder.Size = New System.Drawing.Size(116, 20)
        Me.chbSaveFolder.TabIndex = 18
        Me.chbSaveFolder.Text = "Save in Folder"
        Me.chbSaveFolder.UseVisualStyleBackColor = True
        '
        'chbSaveClipboard
        '
        Me.chbSaveClipboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbSaveClipboard.AutoSize = True
        Me.chbSaveClipboard.Checked = True
        Me.chbSaveClipboard.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbSaveClipboard.Location = New System.Drawing.Point(15, 73)
        Me.chbSaveClipboard.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chbSaveClipboard.Name = "chbSaveClipboard"
        Me.chbSaveClipboard.Size = New System.Drawing.Size(137, 20)
        Me.chbSaveClipboard.TabIndex = 19
        Me.chbSaveClipboard.Text = "Copy to Clipboard"
        Me.chbSaveClipboard.UseVisualStyleBackColor = True
        '
        'chbSaveExcel
        '
        Me.chbSaveExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbSaveExcel.AutoSize = True
        Me.chbSaveExcel.Checked = True
        Me.chbSaveExcel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbSaveExcel.Location = New System.Drawing.Point(18, 23)
        Me.chbSaveExcel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chbSaveExcel.Name = "chbSaveExcel"
        Me.chbSaveExcel.Size = New System.Drawing.Size(110, 20)
        Me.chbSaveExcel.TabIndex = 17
        Me.chbSaveExcel.Text = "Save in Excel"
        Me.chbSaveExcel.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 712)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1219, 26)
        Me.StatusStrip1.TabIndex = 47
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusLabel1
        '
        Me.StatusLabel1.Name = "StatusLabel1"
        Me.StatusLabel1.Size = New System.Drawing.Size(50, 20)
        Me.StatusLabel1.Text = "Ready"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PictureBox1.Location = New System.Drawing.Point(1, 1)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PictureBox1.MaximumSize = New System.Drawing.Size(2665, 2461)
        Me.PictureBox1.MinimumSize = New System.Drawing.Size(132, 122)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(897, 708)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 25
        Me.PictureBox1.TabStop = False
        '
        'BIAX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1219, 738)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chbPMSelectall)
        Me.Controls.Add(Me.clbDisplay_PMChartPoints)
        Me.Controls.Add(Me.chbDisplay)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.gbSelectcase)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "BIAX"
        Me.Text = "Biaxial Analysis"
        Me.gbSelectcase.ResumeLayout(False)
        Me.gbSelectcase.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.gbUMCoptions.ResumeLayout(False)
        Me.gbUMCoptions.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
