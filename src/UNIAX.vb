Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UNIAX
    Inherits System.Windows.Forms.Form

#Region "Variable declaration"
    ''' <summary>
    ''' This field is Public, so code outside the form can read or replace it. It stays Nothing
    ''' until something assigns it.
    ''' </summary>
    Public oXl As Microsoft.Office.Interop.Excel.Application


    Dim g As Graphics
    ''' <summary>
    ''' Each pen is built once, when the form instance is constructed and before InitializeComponent
    ''' runs in New. The same pen objects are then reused by every drawing call on this form, so
    ''' changing a pen's colour or width changes every later use of it.
    ''' </summary>
    Dim pen1 As New Pen(Color.Black, 1.0F)

    Dim pencrack As New Pen(Color.Blue, 1.0F)
    Dim penNA As New Pen(Color.Red, 1.0F)
    ''' <summary>
    ''' pencross and pencross_comp are the only pens here at width 2.0F; all the others are 1.0F.
    ''' </summary>
    Dim pencross As New Pen(Color.Red, 2.0F)
    Dim pencross_comp As New Pen(Color.Blue, 2.0F)
    Dim pennode As New Pen(Color.DarkBlue, 1.0F)
    Dim penduct As New Pen(Color.Red, 1.0F)
    Dim penoutline As New Pen(Color.Black, 1.0F)

    ''' <summary>
    ''' This Font constructor takes the size in points, so these fonts keep their point size
    ''' whatever the pixel density.
    ''' </summary>
    Dim fontstring As New Font("Calibri", 12, FontStyle.Italic)
    Dim fontnode As New Font("Arial", 10)
    Dim fontstringmain As New Font("Calibri", 14, FontStyle.Italic)
    ''' <summary>
    ''' The StringFormat starts with default settings. Any alignment has to be set on it before it
    ''' is passed to a string-drawing call.
    ''' </summary>
    Dim drawFormat As New StringFormat
    Dim MMuresult As String
    Dim resizing As String
    ''' <summary>
    ''' Declared without a type, so it is an Object and any use of it is late-bound.
    ''' </summary>
    Dim bmp_temp
    Dim temp_height As Double
    Dim temp_width As Double
    Dim temp_crop_X As Double
    Dim temp_crop_Y As Double
    ''' <summary>
    ''' overall_magnifier starts at 1.0F; every other numeric field below without an initializer
    ''' starts at zero.
    ''' </summary>
    Dim overall_magnifier As Single = 1.0F
    Dim scrolling As Boolean = False
    Dim initial_display As Boolean = False
    Dim prevent_scrolling As Boolean = False
    Dim relative_dxf As Boolean
    Dim reltive_dxf_path As String
    Dim Show_tendon As Boolean = True
    Dim show_tendonno As Boolean = False
    Dim show_reinf As Boolean = True

    Dim tempNA As Double
    Dim sectareafordisp As Double
    Dim reinfareafordisp As Double
    Dim cgtop_fordisp As Double
    Dim cgbot_fordisp As Double
    Dim firstMOI_fordisp As Double
    Dim secondMOI_fordisp As Double

    ''' <summary>
    ''' no_of_loadcases starts at 1000 rather than the default zero.
    ''' </summary>
    Dim no_of_loadcases As Integer = 1000
    Dim backgroundcolor As Color
    Dim Hpic As Integer
    Dim Bpic As Integer
    Dim magnifier As Single
    Dim casenotoshow As Integer

    ''' <summary>
    ''' These arrays have no bounds yet and stay Nothing until they are ReDim'd, so indexing them
    ''' first throws.
    ''' </summary>
    Dim varying_inicoord(,,) As Double
    Dim varying_coord(,,) As Double
    Dim varying_reinfcoord(,,) As Double

    Dim varying_inireinfcoord(,,) As Double

    Dim total_tendon_area As Double
    Dim varying_iniPTcoord(,,) As Double
    Dim varying_PTcoord(,,) As Double
    Dim nextPTcoord(,) As Double
    Dim maxx_forTransfer As Double
    Dim maxy_forTransfer As Double


    ''' <summary>
    ''' Like the rank-3 arrays above, these rank-2 arrays are Nothing until given bounds. ReDim
    ''' Preserve can only change the size of the last dimension, so any resize that must keep the
    ''' data has to grow the second index.
    ''' </summary>
    Dim coord(,) As Double
    Dim nextcoord(,) As Double
    Dim inicoord(,) As Double

    Dim void_inicoord(,) As Double
    Dim voidexists As Boolean
    Dim temp_nextcoord(,) As Double

    Dim reinfcoord(,) As Double
    Dim nextreinfcoord(,) As Double
    Dim inireinfcoord(,) As Double

    ''' <summary>
    ''' These Double fields have no initializer, so each reads as 0.0 until code assigns it.
    ''' </summary>
    Dim Fck As Double
    Dim Ec As Double
    Dim Gmconc As Double
    Dim Fy As Double
    Dim Es As Double
    Dim Gmsteel As Double
    Dim Fy_PT As Double
    Dim Es_PT As Double
    Dim Gm_PT As Double

    Dim Ec_default As Double

    Dim sectiontype As String
    Dim rotationtheta As Double
    Dim thetainitial As Double
    Dim FinalILL As Double
    Dim FinalITT As Double
    Dim FinalILT As Double
    Dim Finalcgx As Double
    Dim Finalcgy As Double
    Dim Finalarea As Double

    Dim ILL As Double
    Dim ITT As Double
    Dim ILT As Double
    Dim CGX As Double
    Dim CGY As Double
    Dim Sectionarea As Double

    Dim eT1 As Double
    Dim eL1 As Double
    Dim eT As Double
    Dim eL As Double
    Dim eTd As Double
    Dim eLd As Double
    Dim phi As Double
    Dim Concrete_cgx As Double
    Dim Concrete_cgy As Double
    Dim B As Double
    Dim H As Double
    Dim ANALYSISTYPE As String
    ''' <summary>
    ''' VB gives the upper bound here, so this holds 7 entries, indexes 0 to 6.
    ''' </summary>
    Dim maxcasenos As Integer() = New Integer(6) {}
    Dim Outputyesno As String
    Dim maxstrainforstress As Double

    Dim SNo_Global As Integer

    Dim m As Double
    Dim mdash As Double
    Dim P As Double
    Dim ML As Double
    Dim MT As Double
    Dim NA As Double
    Dim theta As Double
    Dim initialET As Double
    Dim initialEL As Double
    Dim sheet1 As String
    Dim sheet2 As String
    Dim UMCyesno As String
    Dim Ptofind As Double
    Dim Mtofind As Double
    ''' <summary>
    ''' These one-dimensional arrays are declared without a size. They are Nothing until they are
    ''' assigned or ReDim'd, unlike the fixed 101-slot strain and stress arrays further down.
    ''' </summary>
    Dim ML_Describe As String()
    Dim MLUMC As Double()
    Dim DXF_UMC As String()
    Dim Vary_Custom_UMC As Integer()
    Dim PUMC As Double()
    Dim Jacking_Stress As Double
    Dim Use_PTyesno As String
    Dim Use_Reinfyesno As String
    Dim PTshift_x As Double
    Dim PTshift_y As Double
    Dim maxstrainconc As Double
    ''' <summary>
    ''' Each array holds 101 points, indexes 0 to 100. The strain and stress arrays of each material
    ''' are sized alike, so index i in one lines up with index i in the other.
    ''' </summary>
    Dim strainconc As Double() = New Double(100) {}
    Dim stressconc As Double() = New Double(100) {}
    Dim straincompsteel As Double() = New Double(100) {}
    Dim stresscompsteel As Double() = New Double(100) {}
    Dim straintensteel As Double() = New Double(100) {}
    Dim stresstensteel As Double() = New Double(100) {}
    Dim strain_PT As Double() = New Double(100) {}
    Dim stress_PT As Double() = New Double(100) {}
    Dim UMCCGX As Double
    Dim UMCCGX2 As Double
    Dim UMCCGY As Double
    Dim UMCILT As Double
    Dim UMCILL As Double
    Dim UMCITT As Double
    Dim MLtofind As Double
    Dim MTtofind As Double
    Dim lever_arm As Double
    Dim maxstrainsteel As Double
    Dim maxstrain_PT As Double
    Dim maxstrainconc_temp As Double
    Dim EndAnalysis As String
    Dim verify As String
    ''' <summary>
    ''' A Boolean field with no initializer starts False.
    ''' </summary>
    Dim stress_strain_curve_read As Boolean

    Dim curve_select As String
    ''' <summary>
    ''' Starts as an empty rectangle at 0,0 with zero size.
    ''' </summary>
    Dim selection As New Rectangle()
    Dim m_Drawing As Boolean = False
    ''' <summary>
    ''' Point is a structure, so m_PanStartPoint already holds 0,0 without New. New Point() gives
    ''' m_PanEndPoint the same 0,0, so both start equal.
    ''' </summary>
    Dim m_PanStartPoint As Point
    Dim m_PanEndPoint As New Point()
    Dim square_click As Boolean = True
    Dim line_click As Boolean = False
    ''' <summary>
    ''' Holds two points, indexes 0 and 1.
    ''' </summary>
    Dim points(1) As Point




    Dim crop_X As Double
    Dim crop_Y As Double
    Dim crop_width As Double
    Dim crop_height As Double

    ''' <summary>
    ''' These Point fields start at 0,0, and old_modifier starts at 0.0.
    ''' </summary>
    Dim focus_point As Point
    Dim old_focus_point As Point
    Dim old_modifier As Double
#End Region

    ''' <summary>
    ''' Every control field stays Nothing until InitializeComponent has run, so no code may use a
    ''' control before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure MyBase.Dispose still runs if components.Dispose throws.
        ' Without it, the form's own window handle and child controls would be left alive.
        Try
            ' Managed objects are touched only when disposing is True, never on the finalizer
            ' path.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call comes last, so the component container is released before the form and
            ' its controls are torn down.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UNIAX))
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.cmbSelectcase = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.gbSelectcase = New System.Windows.Forms.GroupBox()
        Me.chbShowTendon = New System.Windows.Forms.CheckBox()
        Me.chbShowReinf = New System.Windows.Forms.CheckBox()
        Me.chbShowTendonNo = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chbSaveFolder = New System.Windows.Forms.CheckBox()
        Me.chbSaveClipboard = New System.Windows.Forms.CheckBox()
        Me.chbSaveExcel = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.gbSelectcase.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(7, 74)
        Me.RadioButton4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(222, 20)
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.Text = "Ulimate Moment Capacity Check"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Location = New System.Drawing.Point(3, 1)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PictureBox1.MaximumSize = New System.Drawing.Size(2665, 2461)
        Me.PictureBox1.MinimumSize = New System.Drawing.Size(132, 122)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1309, 570)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 37
        Me.PictureBox1.TabStop = False
        '
        'Button10
        '
        Me.Button10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button10.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button10.Location = New System.Drawing.Point(1380, 431)
        Me.Button10.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(133, 31)
        Me.Button10.TabIndex = 40
        Me.Button10.Text = "Save Snapshot"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(7, 25)
        Me.RadioButton1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(112, 20)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "Cross-Section"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'cmbSelectcase
        '
        Me.cmbSelectcase.FormattingEnabled = True
        Me.cmbSelectcase.Location = New System.Drawing.Point(109, 15)
        Me.cmbSelectcase.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbSelectcase.Name = "cmbSelectcase"
        Me.cmbSelectcase.Size = New System.Drawing.Size(132, 24)
        Me.cmbSelectcase.TabIndex = 34
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 18)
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
        Me.GroupBox4.Controls.Add(Me.RadioButton4)
        Me.GroupBox4.Controls.Add(Me.RadioButton1)
        Me.GroupBox4.Location = New System.Drawing.Point(1321, 6)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(251, 108)
        Me.GroupBox4.TabIndex = 39
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Display"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button2.Location = New System.Drawing.Point(139, 20)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(103, 31)
        Me.Button2.TabIndex = 49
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
        Me.RadioButton9.TabIndex = 44
        Me.RadioButton9.Text = "Stress Strain Curves"
        Me.RadioButton9.UseVisualStyleBackColor = True
        '
        'gbSelectcase
        '
        Me.gbSelectcase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSelectcase.Controls.Add(Me.cmbSelectcase)
        Me.gbSelectcase.Controls.Add(Me.Label1)
        Me.gbSelectcase.Location = New System.Drawing.Point(1321, 118)
        Me.gbSelectcase.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbSelectcase.Name = "gbSelectcase"
        Me.gbSelectcase.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gbSelectcase.Size = New System.Drawing.Size(251, 49)
        Me.gbSelectcase.TabIndex = 38
        Me.gbSelectcase.TabStop = False
        Me.gbSelectcase.Text = "Select Case"
        '
        'chbShowTendon
        '
        Me.chbShowTendon.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbShowTendon.AutoSize = True
        Me.chbShowTendon.Location = New System.Drawing.Point(1340, 175)
        Me.chbShowTendon.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chbShowTendon.Name = "chbShowTendon"
        Me.chbShowTendon.Size = New System.Drawing.Size(119, 20)
        Me.chbShowTendon.TabIndex = 41
        Me.chbShowTendon.Text = "Show Tendons"
        Me.chbShowTendon.UseVisualStyleBackColor = True
        '
        'chbShowReinf
        '
        Me.chbShowReinf.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbShowReinf.AutoSize = True
        Me.chbShowReinf.Location = New System.Drawing.Point(1343, 231)
        Me.chbShowReinf.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chbShowReinf.Name = "chbShowReinf"
        Me.chbShowReinf.Size = New System.Drawing.Size(152, 20)
        Me.chbShowReinf.TabIndex = 42
        Me.chbShowReinf.Text = "Show Reinforcement"
        Me.chbShowReinf.UseVisualStyleBackColor = True
        '
        'chbShowTendonNo
        '
        Me.chbShowTendonNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbShowTendonNo.AutoSize = True
        Me.chbShowTendonNo.Location = New System.Drawing.Point(1343, 203)
        Me.chbShowTendonNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chbShowTendonNo.Name = "chbShowTendonNo"
        Me.chbShowTendonNo.Size = New System.Drawing.Size(136, 20)
        Me.chbShowTendonNo.TabIndex = 43
        Me.chbShowTendonNo.Text = "Show Tendon No."
        Me.chbShowTendonNo.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chbSaveFolder)
        Me.GroupBox1.Controls.Add(Me.chbSaveClipboard)
        Me.GroupBox1.Controls.Add(Me.chbSaveExcel)
        Me.GroupBox1.Location = New System.Drawing.Point(1321, 469)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(251, 103)
        Me.GroupBox1.TabIndex = 44
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Snapshot Options"
        '
        'chbSaveFolder
        '
        Me.chbSaveFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbSaveFolder.AutoSize = True
        Me.chbSaveFolder.Checked = True
        Me.chbSaveFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbSaveFolder.Location = New System.Drawing.Point(16, 49)
        Me.chbSaveFolder.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chbSaveFolder.Name = "chbSaveFolder"
        Me.chbSaveFolder.Size = New System.Drawing.Size(116, 20)
        Me.chbSaveFolder.TabIndex = 46
        Me.chbSaveFolder.Text = "Save in Folder"
        Me.chbSaveFolder.UseVisualStyleBackColor = True
        '
        'chbSaveClipboard
        '
        Me.chbSaveClipboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbSaveClipboard.AutoSize = True
        Me.chbSaveClipboard.Checked = True
        Me.chbSaveClipboard.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbSaveClipboard.Location = New System.Drawing.Point(15, 74)
        Me.chbSaveClipboard.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chbSaveClipboard.Name = "chbSaveClipboard"
        Me.chbSaveClipboard.Size = New System.Drawing.Size(137, 20)
        Me.chbSaveClipboard.TabIndex = 45
        Me.chbSaveClipboard.Text = "Copy to Clipboard"
        Me.chbSaveClipboard.UseVisualStyleBackColor = True
        '
        'chbSaveExcel
        '
        Me.chbSaveExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbSaveExcel.AutoSize = True
        Me.chbSaveExcel.Checked = True
        Me.chbSaveExcel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbSaveExcel.Location = New System.Drawing.Point(18, 25)
        Me.chbSaveExcel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chbSaveExcel.Name = "chbSaveExcel"
        Me.chbSaveExcel.Size = New System.Drawing.Size(110, 20)
        Me.chbSaveExcel.TabIndex = 44
        Me.chbSaveExcel.Text = "Save in Excel"
        Me.chbSaveExcel.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 575)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1579, 26)
        Me.StatusStrip1.TabIndex = 48
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusLabel1
        '
        Me.StatusLabel1.Name = "StatusLabel1"
        Me.StatusLabel1.Size = New System.Drawing.Size(50, 20)
        Me.StatusLabel1.Text = "Ready"
        '
        'UNIAX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1579, 601)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chbShowTendonNo)
        Me.Controls.Add(Me.chbShowReinf)
        Me.Controls.Add(Me.chbShowTendon)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.gbSelectcase)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "UNIAX"
        Me.Text = "Uniaxial Analysis"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.gbSelectcase.ResumeLayout(False)
        Me.gbSelectcase.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' With WithEvents, any Handles clause follows the field, so assigning a new control here moves
    ''' its handlers to the new control.
    ''' </summary>
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' InitializeComponent anchors PictureBox1 on all four sides, so it stretches with the form,
    ''' within a minimum of 132 by 122 and a maximum of 2665 by 2461. With CenterImage, an image
    ''' larger than the box is clipped around its centre rather than scaled.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' InitializeComponent adds no items to cmbSelectcase, so its list starts empty and
    ''' SelectedIndex reads -1 until items are added and one is chosen.
    ''' </summary>
    Friend WithEvents cmbSelectcase As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents gbSelectcase As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' InitializeComponent never sets Checked on chbShowTendon, chbShowTendonNo or chbShowReinf, so
    ''' all three start unchecked.
    ''' </summary>
    Friend WithEvents chbShowTendon As System.Windows.Forms.CheckBox
    Friend WithEvents chbShowReinf As System.Windows.Forms.CheckBox
    Friend WithEvents chbShowTendonNo As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' GroupBox1 holds the three snapshot check boxes and is anchored bottom-right, so it stays
    ''' next to Button10 as the form is resized.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' InitializeComponent sets Checked on chbSaveClipboard, chbSaveExcel and chbSaveFolder, so all
    ''' three snapshot options start on.
    ''' </summary>
    Friend WithEvents chbSaveClipboard As System.Windows.Forms.CheckBox
    Friend WithEvents chbSaveExcel As System.Windows.Forms.CheckBox
    Friend WithEvents chbSaveFolder As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Button2 is a child of GroupBox4, so its Location is measured from the group box's corner,
    ''' not from the form's.
    ''' </summary>
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' StatusLabel1 starts with the text "Ready". It lives inside StatusStrip1, which is docked at
    ''' the bottom of the form.
    ''' </summary>
    Friend WithEvents StatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
End Class
