<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Graphic
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Graphic))
        Me.txbAnglex = New System.Windows.Forms.TextBox()
        Me.txbAngleZ = New System.Windows.Forms.TextBox()
        Me.txbAngleY = New System.Windows.Forms.TextBox()
        Me.Scrollx = New System.Windows.Forms.HScrollBar()
        Me.ScrollZ = New System.Windows.Forms.HScrollBar()
        Me.ScrollY = New System.Windows.Forms.HScrollBar()
        Me.VsizeScrollBar = New System.Windows.Forms.VScrollBar()
        Me.Hsizescrollbar = New System.Windows.Forms.HScrollBar()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabDisp = New System.Windows.Forms.TabPage()
        Me.txbResultcol = New System.Windows.Forms.TextBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.txbRestextcol = New System.Windows.Forms.TextBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.txbElemtextcol = New System.Windows.Forms.TextBox()
        Me.txbNodetextcol = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.txbElemcol = New System.Windows.Forms.TextBox()
        Me.txbBackcolor = New System.Windows.Forms.TextBox()
        Me.txbNodcol = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.tabGeo = New System.Windows.Forms.TabPage()
        Me.chbPointnode = New System.Windows.Forms.CheckBox()
        Me.chkAxis = New System.Windows.Forms.CheckBox()
        Me.chbElemno = New System.Windows.Forms.CheckBox()
        Me.chbNodeno = New System.Windows.Forms.CheckBox()
        Me.tabResults = New System.Windows.Forms.TabPage()
        Me.chbDisp = New System.Windows.Forms.CheckBox()
        Me.rdbDxyz = New System.Windows.Forms.RadioButton()
        Me.gbMaxminoption = New System.Windows.Forms.GroupBox()
        Me.cmbMaxminoption = New System.Windows.Forms.ComboBox()
        Me.gbScale = New System.Windows.Forms.GroupBox()
        Me.txbScale = New System.Windows.Forms.TextBox()
        Me.scrollScale = New System.Windows.Forms.HScrollBar()
        Me.gbCaseno = New System.Windows.Forms.GroupBox()
        Me.cmbSelectcase = New System.Windows.Forms.ComboBox()
        Me.chbDiaglabel = New System.Windows.Forms.CheckBox()
        Me.chbForceDiagram = New System.Windows.Forms.CheckBox()
        Me.rdbResMzDxz = New System.Windows.Forms.RadioButton()
        Me.rdbResMyDyz = New System.Windows.Forms.RadioButton()
        Me.rdbResMxDxy = New System.Windows.Forms.RadioButton()
        Me.rdbResFzDz = New System.Windows.Forms.RadioButton()
        Me.rdbResFyDy = New System.Windows.Forms.RadioButton()
        Me.rdbResFxDx = New System.Windows.Forms.RadioButton()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.gbOrient = New System.Windows.Forms.GroupBox()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txbZoom = New System.Windows.Forms.TextBox()
        Me.scrollZoom = New System.Windows.Forms.HScrollBar()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TabControl1.SuspendLayout()
        Me.tabDisp.SuspendLayout()
        Me.tabGeo.SuspendLayout()
        Me.tabResults.SuspendLayout()
        Me.gbMaxminoption.SuspendLayout()
        Me.gbScale.SuspendLayout()
        Me.gbCaseno.SuspendLayout()
        Me.gbOrient.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txbAnglex
        '
        Me.txbAnglex.Location = New System.Drawing.Point(196, 18)
        Me.txbAnglex.Name = "txbAnglex"
        Me.txbAnglex.Size = New System.Drawing.Size(70, 22)
        Me.txbAnglex.TabIndex = 13
        '
        'txbAngleZ
        '
        Me.txbAngleZ.Location = New System.Drawing.Point(196, 78)
        Me.txbAngleZ.Name = "txbAngleZ"
        Me.txbAngleZ.Size = New System.Drawing.Size(70, 22)
        Me.txbAngleZ.TabIndex = 14
        '
        'txbAngleY
        '
        Me.txbAngleY.Location = New System.Drawing.Point(196, 48)
        Me.txbAngleY.Name = "txbAngleY"
        Me.txbAngleY.Size = New System.Drawing.Size(70, 22)
        Me.txbAngleY.TabIndex = 15
        '
        'Scrollx
        '
        Me.Scrollx.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Scrollx.Location = New System.Drawing.Point(5, 18)
        Me.Scrollx.Maximum = 360
        Me.Scrollx.Name = "Scrollx"
        Me.Scrollx.Size = New System.Drawing.Size(187, 24)
        Me.Scrollx.TabIndex = 19
        Me.Scrollx.Tag = ""
        '
        'ScrollZ
        '
        Me.ScrollZ.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ScrollZ.Location = New System.Drawing.Point(5, 78)
        Me.ScrollZ.Maximum = 360
        Me.ScrollZ.Name = "ScrollZ"
        Me.ScrollZ.Size = New System.Drawing.Size(187, 24)
        Me.ScrollZ.TabIndex = 20
        '
        'ScrollY
        '
        Me.ScrollY.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ScrollY.Location = New System.Drawing.Point(5, 48)
        Me.ScrollY.Maximum = 360
        Me.ScrollY.Name = "ScrollY"
        Me.ScrollY.Size = New System.Drawing.Size(187, 24)
        Me.ScrollY.TabIndex = 21
        '
        'VsizeScrollBar
        '
        Me.VsizeScrollBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VsizeScrollBar.Location = New System.Drawing.Point(549, 1)
        Me.VsizeScrollBar.Maximum = 1000
        Me.VsizeScrollBar.MaximumSize = New System.Drawing.Size(20, 2000)
        Me.VsizeScrollBar.Minimum = -1000
        Me.VsizeScrollBar.MinimumSize = New System.Drawing.Size(20, 100)
        Me.VsizeScrollBar.Name = "VsizeScrollBar"
        Me.VsizeScrollBar.Size = New System.Drawing.Size(20, 602)
        Me.VsizeScrollBar.TabIndex = 23
        '
        'Hsizescrollbar
        '
        Me.Hsizescrollbar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Hsizescrollbar.Location = New System.Drawing.Point(1, 596)
        Me.Hsizescrollbar.Maximum = 1000
        Me.Hsizescrollbar.MaximumSize = New System.Drawing.Size(2000, 20)
        Me.Hsizescrollbar.Minimum = -1000
        Me.Hsizescrollbar.MinimumSize = New System.Drawing.Size(100, 20)
        Me.Hsizescrollbar.Name = "Hsizescrollbar"
        Me.Hsizescrollbar.Size = New System.Drawing.Size(548, 20)
        Me.Hsizescrollbar.TabIndex = 24
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tabDisp)
        Me.TabControl1.Controls.Add(Me.tabGeo)
        Me.TabControl1.Controls.Add(Me.tabResults)
        Me.TabControl1.Location = New System.Drawing.Point(573, 1)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(276, 436)
        Me.TabControl1.TabIndex = 26
        '
        'tabDisp
        '
        Me.tabDisp.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tabDisp.Controls.Add(Me.txbResultcol)
        Me.tabDisp.Controls.Add(Me.Button8)
        Me.tabDisp.Controls.Add(Me.txbRestextcol)
        Me.tabDisp.Controls.Add(Me.Button7)
        Me.tabDisp.Controls.Add(Me.txbElemtextcol)
        Me.tabDisp.Controls.Add(Me.txbNodetextcol)
        Me.tabDisp.Controls.Add(Me.Button5)
        Me.tabDisp.Controls.Add(Me.Button6)
        Me.tabDisp.Controls.Add(Me.txbElemcol)
        Me.tabDisp.Controls.Add(Me.txbBackcolor)
        Me.tabDisp.Controls.Add(Me.txbNodcol)
        Me.tabDisp.Controls.Add(Me.Button4)
        Me.tabDisp.Controls.Add(Me.Button3)
        Me.tabDisp.Controls.Add(Me.Button2)
        Me.tabDisp.Location = New System.Drawing.Point(4, 25)
        Me.tabDisp.Name = "tabDisp"
        Me.tabDisp.Padding = New System.Windows.Forms.Padding(3)
        Me.tabDisp.Size = New System.Drawing.Size(268, 407)
        Me.tabDisp.TabIndex = 0
        Me.tabDisp.Text = "Display"
        '
        'txbResultcol
        '
        Me.txbResultcol.Location = New System.Drawing.Point(158, 118)
        Me.txbResultcol.Name = "txbResultcol"
        Me.txbResultcol.Size = New System.Drawing.Size(102, 22)
        Me.txbResultcol.TabIndex = 43
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(7, 114)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(144, 29)
        Me.Button8.TabIndex = 42
        Me.Button8.Text = "Result Color"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'txbRestextcol
        '
        Me.txbRestextcol.Location = New System.Drawing.Point(158, 276)
        Me.txbRestextcol.Name = "txbRestextcol"
        Me.txbRestextcol.Size = New System.Drawing.Size(102, 22)
        Me.txbRestextcol.TabIndex = 41
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(7, 272)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(144, 29)
        Me.Button7.TabIndex = 40
        Me.Button7.Text = "Result Text Color"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'txbElemtextcol
        '
        Me.txbElemtextcol.Location = New System.Drawing.Point(158, 240)
        Me.txbElemtextcol.Name = "txbElemtextcol"
        Me.txbElemtextcol.Size = New System.Drawing.Size(102, 22)
        Me.txbElemtextcol.TabIndex = 39
        '
        'txbNodetextcol
        '
        Me.txbNodetextcol.Location = New System.Drawing.Point(158, 204)
        Me.txbNodetextcol.Name = "txbNodetextcol"
        Me.txbNodetextcol.Size = New System.Drawing.Size(102, 22)
        Me.txbNodetextcol.TabIndex = 37
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(7, 237)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(144, 28)
        Me.Button5.TabIndex = 36
        Me.Button5.Text = "Member Text Color"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(7, 201)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(144, 29)
        Me.Button6.TabIndex = 35
        Me.Button6.Text = "Node Text Color"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'txbElemcol
        '
        Me.txbElemcol.Location = New System.Drawing.Point(158, 46)
        Me.txbElemcol.Name = "txbElemcol"
        Me.txbElemcol.Size = New System.Drawing.Size(102, 22)
        Me.txbElemcol.TabIndex = 33
        '
        'txbBackcolor
        '
        Me.txbBackcolor.Location = New System.Drawing.Point(158, 82)
        Me.txbBackcolor.Name = "txbBackcolor"
        Me.txbBackcolor.Size = New System.Drawing.Size(102, 22)
        Me.txbBackcolor.TabIndex = 32
        '
        'txbNodcol
        '
        Me.txbNodcol.Location = New System.Drawing.Point(158, 10)
        Me.txbNodcol.Name = "txbNodcol"
        Me.txbNodcol.Size = New System.Drawing.Size(102, 22)
        Me.txbNodcol.TabIndex = 31
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(7, 43)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(144, 29)
        Me.Button4.TabIndex = 30
        Me.Button4.Text = "Member Color"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(7, 7)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(144, 29)
        Me.Button3.TabIndex = 29
        Me.Button3.Text = "Node Color"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(7, 78)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(144, 29)
        Me.Button2.TabIndex = 28
        Me.Button2.Text = "Background Color"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'tabGeo
        '
        Me.tabGeo.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tabGeo.Controls.Add(Me.chbPointnode)
        Me.tabGeo.Controls.Add(Me.chkAxis)
        Me.tabGeo.Controls.Add(Me.chbElemno)
        Me.tabGeo.Controls.Add(Me.chbNodeno)
        Me.tabGeo.Location = New System.Drawing.Point(4, 25)
        Me.tabGeo.Name = "tabGeo"
        Me.tabGeo.Padding = New System.Windows.Forms.Padding(3)
        Me.tabGeo.Size = New System.Drawing.Size(268, 407)
        Me.tabGeo.TabIndex = 1
        Me.tabGeo.Text = "Geometry"
        '
        'chbPointnode
        '
        Me.chbPointnode.AutoSize = True
        Me.chbPointnode.Location = New System.Drawing.Point(7, 12)
        Me.chbPointnode.Name = "chbPointnode"
        Me.chbPointnode.Size = New System.Drawing.Size(60, 20)
        Me.chbPointnode.TabIndex = 3
        Me.chbPointnode.Text = "Node"
        Me.chbPointnode.UseVisualStyleBackColor = True
        '
        'chkAxis
        '
        Me.chkAxis.AutoSize = True
        Me.chkAxis.Location = New System.Drawing.Point(7, 81)
        Me.chkAxis.Name = "chkAxis"
        Me.chkAxis.Size = New System.Drawing.Size(139, 20)
        Me.chkAxis.TabIndex = 2
        Me.chkAxis.Text = "Element Local Axis"
        Me.chkAxis.UseVisualStyleBackColor = True
        Me.chkAxis.Visible = False
        '
        'chbElemno
        '
        Me.chbElemno.AutoSize = True
        Me.chbElemno.Location = New System.Drawing.Point(7, 58)
        Me.chbElemno.Name = "chbElemno"
        Me.chbElemno.Size = New System.Drawing.Size(133, 20)
        Me.chbElemno.TabIndex = 1
        Me.chbElemno.Text = "Element Numbers"
        Me.chbElemno.UseVisualStyleBackColor = True
        '
        'chbNodeno
        '
        Me.chbNodeno.AutoSize = True
        Me.chbNodeno.Location = New System.Drawing.Point(7, 35)
        Me.chbNodeno.Name = "chbNodeno"
        Me.chbNodeno.Size = New System.Drawing.Size(118, 20)
        Me.chbNodeno.TabIndex = 0
        Me.chbNodeno.Text = "Node Numbers"
        Me.chbNodeno.UseVisualStyleBackColor = True
        '
        'tabResults
        '
        Me.tabResults.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tabResults.Controls.Add(Me.chbDisp)
        Me.tabResults.Controls.Add(Me.rdbDxyz)
        Me.tabResults.Controls.Add(Me.gbMaxminoption)
        Me.tabResults.Controls.Add(Me.gbScale)
        Me.tabResults.Controls.Add(Me.gbCaseno)
        Me.tabResults.Controls.Add(Me.chbDiaglabel)
        Me.tabResults.Controls.Add(Me.chbForceDiagram)
        Me.tabResults.Controls.Add(Me.rdbResMzDxz)
        Me.tabResults.Controls.Add(Me.rdbResMyDyz)
        Me.tabResults.Controls.Add(Me.rdbResMxDxy)
        Me.tabResults.Controls.Add(Me.rdbResFzDz)
        Me.tabResults.Controls.Add(Me.rdbResFyDy)
        Me.tabResults.Controls.Add(Me.rdbResFxDx)
        Me.tabResults.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tabResults.Location = New System.Drawing.Point(4, 25)
        Me.tabResults.Name = "tabResults"
        Me.tabResults.Size = New System.Drawing.Size(268, 407)
        Me.tabResults.TabIndex = 2
        Me.tabResults.Text = "Results"
        '
        'chbDisp
        '
        Me.chbDisp.AutoSize = True
        Me.chbDisp.Location = New System.Drawing.Point(4, 3)
        Me.chbDisp.Name = "chbDisp"
        Me.chbDisp.Size = New System.Drawing.Size(116, 20)
        Me.chbDisp.TabIndex = 39
        Me.chbDisp.Text = "Displacements"
        Me.chbDisp.UseVisualStyleBackColor = True
        '
        'rdbDxyz
        '
        Me.rdbDxyz.AutoSize = True
        Me.rdbDxyz.Location = New System.Drawing.Point(4, 200)
        Me.rdbDxyz.Name = "rdbDxyz"
        Me.rdbDxyz.Size = New System.Drawing.Size(111, 20)
        Me.rdbDxyz.TabIndex = 38
        Me.rdbDxyz.Text = "Mz - Moment Z"
        Me.rdbDxyz.UseVisualStyleBackColor = True
        '
        'gbMaxminoption
        '
        Me.gbMaxminoption.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbMaxminoption.Controls.Add(Me.cmbMaxminoption)
        Me.gbMaxminoption.Location = New System.Drawing.Point(4, 347)
        Me.gbMaxminoption.Name = "gbMaxminoption"
        Me.gbMaxminoption.Size = New System.Drawing.Size(258, 55)
        Me.gbMaxminoption.TabIndex = 37
        Me.gbMaxminoption.TabStop = False
        Me.gbMaxminoption.Text = "Combination Display Option"
        '
        'cmbMaxminoption
        '
        Me.cmbMaxminoption.FormattingEnabled = True
        Me.cmbMaxminoption.Location = New System.Drawing.Point(7, 22)
        Me.cmbMaxminoption.Name = "cmbMaxminoption"
        Me.cmbMaxminoption.Size = New System.Drawing.Size(244, 24)
        Me.cmbMaxminoption.TabIndex = 36
        '
        'gbScale
        '
        Me.gbScale.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbScale.Controls.Add(Me.txbScale)
        Me.gbScale.Controls.Add(Me.scrollScale)
        Me.gbScale.Location = New System.Drawing.Point(4, 225)
        Me.gbScale.Name = "gbScale"
        Me.gbScale.Size = New System.Drawing.Size(258, 54)
        Me.gbScale.TabIndex = 30
        Me.gbScale.TabStop = False
        Me.gbScale.Text = "Scale"
        '
        'txbScale
        '
        Me.txbScale.Location = New System.Drawing.Point(192, 22)
        Me.txbScale.Name = "txbScale"
        Me.txbScale.Size = New System.Drawing.Size(59, 22)
        Me.txbScale.TabIndex = 22
        '
        'scrollScale
        '
        Me.scrollScale.Cursor = System.Windows.Forms.Cursors.Hand
        Me.scrollScale.Location = New System.Drawing.Point(5, 22)
        Me.scrollScale.Minimum = -100
        Me.scrollScale.Name = "scrollScale"
        Me.scrollScale.Size = New System.Drawing.Size(183, 23)
        Me.scrollScale.TabIndex = 21
        Me.scrollScale.Tag = ""
        Me.scrollScale.Value = 1
        '
        'gbCaseno
        '
        Me.gbCaseno.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbCaseno.Controls.Add(Me.cmbSelectcase)
        Me.gbCaseno.Location = New System.Drawing.Point(4, 286)
        Me.gbCaseno.Name = "gbCaseno"
        Me.gbCaseno.Size = New System.Drawing.Size(258, 54)
        Me.gbCaseno.TabIndex = 29
        Me.gbCaseno.TabStop = False
        Me.gbCaseno.Text = "Load Case / Combination Number"
        '
        'cmbSelectcase
        '
        Me.cmbSelectcase.FormattingEnabled = True
        Me.cmbSelectcase.Location = New System.Drawing.Point(7, 22)
        Me.cmbSelectcase.Name = "cmbSelectcase"
        Me.cmbSelectcase.Size = New System.Drawing.Size(244, 24)
        Me.cmbSelectcase.TabIndex = 36
        '
        'chbDiaglabel
        '
        Me.chbDiaglabel.AutoSize = True
        Me.chbDiaglabel.Location = New System.Drawing.Point(4, 42)
        Me.chbDiaglabel.Name = "chbDiaglabel"
        Me.chbDiaglabel.Size = New System.Drawing.Size(67, 20)
        Me.chbDiaglabel.TabIndex = 25
        Me.chbDiaglabel.Text = "Labels"
        Me.chbDiaglabel.UseVisualStyleBackColor = True
        '
        'chbForceDiagram
        '
        Me.chbForceDiagram.AutoSize = True
        Me.chbForceDiagram.Location = New System.Drawing.Point(125, 3)
        Me.chbForceDiagram.Name = "chbForceDiagram"
        Me.chbForceDiagram.Size = New System.Drawing.Size(123, 20)
        Me.chbForceDiagram.TabIndex = 24
        Me.chbForceDiagram.Text = "Force Diagrams"
        Me.chbForceDiagram.UseVisualStyleBackColor = True
        '
        'rdbResMzDxz
        '
        Me.rdbResMzDxz.AutoSize = True
        Me.rdbResMzDxz.Location = New System.Drawing.Point(4, 177)
        Me.rdbResMzDxz.Name = "rdbResMzDxz"
        Me.rdbResMzDxz.Size = New System.Drawing.Size(111, 20)
        Me.rdbResMzDxz.TabIndex = 9
        Me.rdbResMzDxz.Text = "Mz - Moment Z"
        Me.rdbResMzDxz.UseVisualStyleBackColor = True
        '
        'rdbResMyDyz
        '
        Me.rdbResMyDyz.AutoSize = True
        Me.rdbResMyDyz.Location = New System.Drawing.Point(4, 153)
        Me.rdbResMyDyz.Name = "rdbResMyDyz"
        Me.rdbResMyDyz.Size = New System.Drawing.Size(113, 20)
        Me.rdbResMyDyz.TabIndex = 8
        Me.rdbResMyDyz.Text = "My - Moment Y"
        Me.rdbResMyDyz.UseVisualStyleBackColor = True
        '
        'rdbResMxDxy
        '
        Me.rdbResMxDxy.AutoSize = True
        Me.rdbResMxDxy.Location = New System.Drawing.Point(4, 130)
        Me.rdbResMxDxy.Name = "rdbResMxDxy"
        Me.rdbResMxDxy.Size = New System.Drawing.Size(98, 20)
        Me.rdbResMxDxy.TabIndex = 7
        Me.rdbResMxDxy.Text = "Mx - Torsion"
        Me.rdbResMxDxy.UseVisualStyleBackColor = True
        '
        'rdbResFzDz
        '
        Me.rdbResFzDz.AutoSize = True
        Me.rdbResFzDz.Location = New System.Drawing.Point(4, 107)
        Me.rdbResFzDz.Name = "rdbResFzDz"
        Me.rdbResFzDz.Size = New System.Drawing.Size(96, 20)
        Me.rdbResFzDz.TabIndex = 6
        Me.rdbResFzDz.Text = "Fz - Shear Z"
        Me.rdbResFzDz.UseVisualStyleBackColor = True
        '
        'rdbResFyDy
        '
        Me.rdbResFyDy.AutoSize = True
        Me.rdbResFyDy.Location = New System.Drawing.Point(4, 84)
        Me.rdbResFyDy.Name = "rdbResFyDy"
        Me.rdbResFyDy.Size = New System.Drawing.Size(98, 20)
        Me.rdbResFyDy.TabIndex = 5
        Me.rdbResFyDy.Text = "Fy - Shear Y"
        Me.rdbResFyDy.UseVisualStyleBackColor = True
        '
        'rdbResFxDx
        '
        Me.rdbResFxDx.AutoSize = True
        Me.rdbResFxDx.Location = New System.Drawing.Point(4, 61)
        Me.rdbResFxDx.Name = "rdbResFxDx"
        Me.rdbResFxDx.Size = New System.Drawing.Size(78, 20)
        Me.rdbResFxDx.TabIndex = 4
        Me.rdbResFxDx.Text = "Fx - Axial"
        Me.rdbResFxDx.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button1.Location = New System.Drawing.Point(650, 444)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 29)
        Me.Button1.TabIndex = 26
        Me.Button1.Text = "Save Snapshot"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'gbOrient
        '
        Me.gbOrient.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbOrient.Controls.Add(Me.Scrollx)
        Me.gbOrient.Controls.Add(Me.txbAngleY)
        Me.gbOrient.Controls.Add(Me.ScrollZ)
        Me.gbOrient.Controls.Add(Me.txbAngleZ)
        Me.gbOrient.Controls.Add(Me.Button12)
        Me.gbOrient.Controls.Add(Me.txbAnglex)
        Me.gbOrient.Controls.Add(Me.ScrollY)
        Me.gbOrient.Location = New System.Drawing.Point(573, 480)
        Me.gbOrient.Name = "gbOrient"
        Me.gbOrient.Size = New System.Drawing.Size(276, 175)
        Me.gbOrient.TabIndex = 27
        Me.gbOrient.TabStop = False
        Me.gbOrient.Text = "Orientation"
        '
        'Button12
        '
        Me.Button12.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button12.Image = My.Resources.Resources._3dView
        Me.Button12.Location = New System.Drawing.Point(67, 105)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(79, 47)
        Me.Button12.TabIndex = 18
        Me.Button12.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.txbZoom)
        Me.GroupBox1.Controls.Add(Me.scrollZoom)
        Me.GroupBox1.Location = New System.Drawing.Point(573, 659)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(276, 54)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Zoom"
        '
        'txbZoom
        '
        Me.txbZoom.Location = New System.Drawing.Point(196, 18)
        Me.txbZoom.Name = "txbZoom"
        Me.txbZoom.Size = New System.Drawing.Size(70, 22)
        Me.txbZoom.TabIndex = 20
        '
        'scrollZoom
        '
        Me.scrollZoom.Cursor = System.Windows.Forms.Cursors.Hand
        Me.scrollZoom.Location = New System.Drawing.Point(5, 18)
        Me.scrollZoom.Minimum = -100
        Me.scrollZoom.Name = "scrollZoom"
        Me.scrollZoom.Size = New System.Drawing.Size(187, 24)
        Me.scrollZoom.TabIndex = 19
        Me.scrollZoom.Tag = ""
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Location = New System.Drawing.Point(1, 1)
        Me.PictureBox1.MaximumSize = New System.Drawing.Size(2000, 2000)
        Me.PictureBox1.MinimumSize = New System.Drawing.Size(100, 100)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(548, 595)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Graphic
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(854, 622)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gbOrient)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Hsizescrollbar)
        Me.Controls.Add(Me.VsizeScrollBar)
        Me.Controls.Add(Me.PictureBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(2400, 2308)
        Me.MinimumSize = New System.Drawing.Size(444, 173)
        Me.Name = "Graphic"
        Me.Text = "Structural Analysis"
        Me.TabControl1.ResumeLayout(False)
        Me.tabDisp.ResumeLayout(False)
        Me.tabDisp.PerformLayout()
        Me.tabGeo.ResumeLayout(False)
        Me.tabGeo.PerformLayout()
        Me.tabResults.ResumeLayout(False)
        Me.tabResults.PerformLayout()
        Me.gbMaxminoption.ResumeLayout(False)
        Me.gbScale.ResumeLayout(False)
        Me.gbScale.PerformLayout()
        Me.gbCaseno.ResumeLayout(False)
        Me.gbOrient.ResumeLayout(False)
        Me.gbOrient.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txbAnglex As System.Windows.Forms.TextBox
    Friend WithEvents txbAngleZ As System.Windows.Forms.TextBox
    Friend WithEvents txbAngleY As System.Windows.Forms.TextBox
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Scrollx As System.Windows.Forms.HScrollBar
    Friend WithEvents ScrollZ As System.Windows.Forms.HScrollBar
    Friend WithEvents ScrollY As System.Windows.Forms.HScrollBar
    Friend WithEvents VsizeScrollBar As System.Windows.Forms.VScrollBar
    Friend WithEvents Hsizescrollbar As System.Windows.Forms.HScrollBar
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabDisp As System.Windows.Forms.TabPage
    Friend WithEvents tabGeo As System.Windows.Forms.TabPage
    Friend WithEvents tabResults As System.Windows.Forms.TabPage
    Friend WithEvents gbOrient As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents scrollZoom As System.Windows.Forms.HScrollBar
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents txbNodcol As System.Windows.Forms.TextBox
    Friend WithEvents txbElemcol As System.Windows.Forms.TextBox
    Friend WithEvents txbBackcolor As System.Windows.Forms.TextBox
    Friend WithEvents txbZoom As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txbElemtextcol As System.Windows.Forms.TextBox
    Friend WithEvents txbNodetextcol As System.Windows.Forms.TextBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents chbElemno As System.Windows.Forms.CheckBox
    Friend WithEvents chbNodeno As System.Windows.Forms.CheckBox
    Friend WithEvents chkAxis As System.Windows.Forms.CheckBox
    Friend WithEvents chbPointnode As System.Windows.Forms.CheckBox
    Friend WithEvents txbScale As System.Windows.Forms.TextBox
    Friend WithEvents scrollScale As System.Windows.Forms.HScrollBar
    Friend WithEvents rdbResMzDxz As System.Windows.Forms.RadioButton
    Friend WithEvents rdbResMyDyz As System.Windows.Forms.RadioButton
    Friend WithEvents rdbResMxDxy As System.Windows.Forms.RadioButton
    Friend WithEvents rdbResFzDz As System.Windows.Forms.RadioButton
    Friend WithEvents rdbResFyDy As System.Windows.Forms.RadioButton
    Friend WithEvents rdbResFxDx As System.Windows.Forms.RadioButton
    Friend WithEvents chbDiaglabel As System.Windows.Forms.CheckBox
    Friend WithEvents chbForceDiagram As System.Windows.Forms.CheckBox
    Friend WithEvents gbCaseno As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSelectcase As System.Windows.Forms.ComboBox
    Friend WithEvents gbScale As System.Windows.Forms.GroupBox
    Friend WithEvents gbMaxminoption As System.Windows.Forms.GroupBox
    Friend WithEvents cmbMaxminoption As System.Windows.Forms.ComboBox
    Friend WithEvents chbDisp As System.Windows.Forms.CheckBox
    Friend WithEvents rdbDxyz As System.Windows.Forms.RadioButton
    Friend WithEvents txbRestextcol As System.Windows.Forms.TextBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents txbResultcol As System.Windows.Forms.TextBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
End Class
