' Windows Forms form class that holds the state shared by its event handlers and analysis
' routines: polygon and reinforcement coordinate matrices, material and section values, load-case
' and result arrays, drawing pens and fonts, zoom and pan state, and a reference to an Excel
' application object. Only construction and disposal are coded here, so every other member starts
' at its declared initial value or at the language default (zero, False, Nothing) until other code
' assigns it. Dynamic arrays declared without bounds stay Nothing until they are ReDimmed, so code
' that reads them must run after whatever sizes them.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Public, so code outside the form can assign or read it; it is Nothing until set, so any use
    ''' must follow that assignment.
    ''' </summary>
    Public oXl As Microsoft.Office.Interop.Excel.Application
    ''' <summary>
    ''' A Graphics object is not created here; it stays Nothing until assigned, so drawing calls
    ''' must come after that.
    ''' </summary>
    Dim g As System.Drawing.Graphics
    ''' <summary>
    ''' Width-1 pens are used for thin lines; the black pen here and the outline pen below have the
    ''' same colour and width but are separate objects, so changing one does not change the other.
    ''' </summary>
    Dim pen1 As New System.Drawing.Pen(System.Drawing.Color.Black, 1)
    Dim pencrack As New System.Drawing.Pen(System.Drawing.Color.Blue, 1)
    Dim penNA As New System.Drawing.Pen(System.Drawing.Color.Red, 1)
    ''' <summary>
    ''' The two cross pens are twice the width of the other pens, red and blue, so these marks stand
    ''' out against the width-1 lines.
    ''' </summary>
    Dim pencross As New System.Drawing.Pen(System.Drawing.Color.Red, 2)
    Dim pencross_comp As New System.Drawing.Pen(System.Drawing.Color.Blue, 2)
    Dim pennode As New System.Drawing.Pen(System.Drawing.Color.DarkBlue, 1)
    Dim penoutline As New System.Drawing.Pen(System.Drawing.Color.Black, 1)
    Dim fontstring As New System.Drawing.Font("Calibri", 12, System.Drawing.FontStyle.Italic)
    Dim fontnode As New System.Drawing.Font("Arial", 10)
    Dim fontstringmain As New System.Drawing.Font("Calibri", 14, System.Drawing.FontStyle.Italic)
    ''' <summary>
    ''' Created with default settings; any alignment or direction must be set on this shared
    ''' instance before it is used in DrawString calls.
    ''' </summary>
    Dim drawFormat As New System.Drawing.StringFormat
    Dim MMuresult As String
    Dim resizing As String
    Dim tempNA As Double
    Dim sectareafordisp As Double
    Dim Core_sectarea As Double
    Dim max_reinf_dia As Double
    Dim reinfareafordisp As Double
    ''' <summary>
    ''' Starts at 1000 rather than the default zero, so code that sizes load-case arrays from it
    ''' gets that count unless it is reassigned.
    ''' </summary>
    Dim no_of_loadcases As Integer = 1000
    Dim rotation_freeze As Boolean
    ''' <summary>
    ''' Comma-separated list of six labels ending in Custom; code that splits it on commas gets six
    ''' entries, and adding or reordering labels shifts any index-based selection.
    ''' </summary>
    Dim concrete_curve_list As String = "IRC112:Recto-Parabolic,IRC112:Confined,IRC112:Bilinear,IRS:Parabolic,BS5400:Parabolic,Custom"
    ''' <summary>
    ''' Also six comma-separated labels ending in Custom, kept in the same form as the concrete list
    ''' so both can be split the same way.
    ''' </summary>
    Dim reinf_curve_list As String = "IRC112:Idealised Bilinear,IRC112:Simplified Bilinear,IRS:Fig4A,IRS:Fig4B,BS5400:Fig2,Custom"
    Dim temp_height As Double
    Dim temp_width As Double
    Dim temp_crop_X As Double
    Dim temp_crop_Y As Double
    ''' <summary>
    ''' Starts at 1 so that, before any zoom, multiplying by it leaves sizes unchanged; a default of
    ''' zero would collapse everything drawn to a point.
    ''' </summary>
    Dim overall_magnifier As Single = 1
    Dim scrolling As Boolean = False
    Dim initial_display As Boolean = False
    Dim prevent_scrolling As Boolean = False
    Dim backgroundcolor As Color
    Dim Hpic As Integer
    Dim Bpic As Integer
    Dim magnifier As Single
    Dim casenotoshow As Integer
    'To display for Main_RC class
    Dim MOI_Ixx_Conc_For_Output As Double
    Dim MOI_Iyy_Conc_For_Output As Double
    Dim MOI_Ixx_Gross_For_Output As Double
    Dim MOI_Iyy_Gross_For_Output As Double

    ''' <summary>
    ''' Matrix coord to store the coordinates of the polygon
    ''' </summary>
    ''' <remarks></remarks>
    Dim coord(,) As Double         'stores the nodal coordinates
    ''' <summary>
    ''' Like coord, these two-dimensional matrices are Nothing until ReDimmed; keeping inicoord as a
    ''' separate copy only works if it is filled with new values rather than pointed at the same
    ''' array as coord.
    ''' </summary>
    Dim nextcoord(,) As Double   'next coordinates
    Dim inicoord(,) As Double        'Copy of coord 
    Dim void_inicoord(,) As Double
    Dim voidexists As Boolean

    ''' <summary>
    ''' Another unsized two-dimensional matrix; it must be allocated before any element is written.
    ''' </summary>
    Dim temp_nextcoord(,) As Double   'next coordinates
    Dim reinfcoord(,) As Double    'stores the Reinforcment coordinates
    Dim nextreinfcoord(,) As Double
    Dim inireinfcoord(,) As Double

    Dim Fck As Double
    Dim Ec As Double
    Dim Gmconc As Double
    Dim Fy As Double
    Dim Es As Double
    Dim Gmsteel As Double
    Dim PSconc As Double
    Dim PStensteel As Double
    Dim PScompsteel As Double
    Dim Ec_default As Double
    Dim sectiontype As String
    Dim reinforcement_type As String
    'Variables for Co-ordinate
    Dim rotationtheta As Double
    Dim thetainitial As Double
    Dim FinalILL As Double
    Dim FinalITT As Double
    Dim FinalILT As Double
    Dim Finalcgx As Double
    Dim Finalcgy As Double
    Dim Finalarea As Double

    'Variables for Co-ordinate transform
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
    Dim b1 As Double
    Dim H1 As Double
    Dim haunch As Double
    Dim d2 As Double


    Dim ANALYSISTYPE As String
    Dim ODRatio As Double
    ''' <summary>
    ''' Two-dimensional per-case matrices, unsized until ReDimmed; their bounds must cover every
    ''' case index that is later read.
    ''' </summary>
    Dim Pcrack(,) As Double
    Dim MLcrack(,) As Double
    Dim MTcrack(,) As Double
    Dim MgDl As Double
    Dim MqLL As Double

    'Crack Width Output
    Dim diam As Double
    Dim actcover As Double
    Dim cc As Double
    Dim diastirrup As Double
    Dim cov As Double
    Dim crack As Double                 'actual crack width
    Dim cnom As Double
    'M for tension, m' for compression
    Dim mcrack As Double
    Dim mdashcrack As Double
    Dim mcracktype As String
    Dim mdashcracktype As String
    Dim acr() As Double
    Dim crackcoord(,) As Double
    Dim crackstrain() As Double
    Dim crackcentroidx As Double
    Dim crackcentroidy As Double
    Dim cracktensionsteel As Double
    Dim crackdc As Double
    Dim cracktotaldepth As Double
    Dim crackbt As Double
    Dim inscoord(,) As Double
    Dim finalacr As Double
    Dim finalstrain1 As Double
    Dim finalde As Double
    Dim finaladash As Double
    Dim finalstrains As Double
    Dim finaldeltainitial As Double
    Dim finaldeltae As Double
    Dim finalstrainm As Double
    Dim finalcrack24 As Double
    ' Matrices for crack result
    Dim CrackResultAcr() As Double, CrackResultdc() As Double, CrackResultdepth() As Double, CrackResultstrain1() As Double, CrackResultde() As Double, CrackResultbt() As Double
    Dim CrackResultadash() As Double, CrackResultMgDL() As Double, CrackResultMqLL() As Double, CrackResultstrains() As Double, CrackResulttensionsteel() As Double, CrackResultdeltainitial() As Double
    Dim CrackResultdeltae() As Double, CrackResultstrainm() As Double, CrackResultcrack24() As Double
    Dim CrackResulttheta() As Double
    Dim CrackResultNA() As Double
    Dim crackvalue1() As Double, crackvalue2() As Double
    ''' <summary>
    ''' VB bounds are inclusive, so (6) gives seven elements, indices 0 to 6.
    ''' </summary>
    Dim maxcasenos(6) As Integer
    Dim Outputyesno As String
    Dim MxxMyyyesno As String
    Dim Resistfactoryesno As String
    Dim maxstrainforstress As Double
    Dim SNo_Global As Integer

    ''' <summary>
    ''' Several variables are declared on one line; each still gets its own default of zero or
    ''' Nothing.
    ''' </summary>
    Dim m As Double, mdash As Double
    Dim mstresstype As String, mdashstresstype As String
    Dim mstress As Double, mdashstress As Double

    Dim Pcase(,) As Double
    Dim MLcase(,) As Double
    Dim MTcase(,) As Double
    Dim SigmaC As Double
    Dim SigmaSC As Double
    Dim SigmaST As Double
    Dim Resulttheta() As Double
    Dim NAresult() As Double
    Dim Maxstrainresult() As Double
    Dim ResultSigmaC() As Double
    Dim ResultSigmaSC() As Double
    Dim ResultSigmaST() As Double
    Dim NA As Double
    Dim theta As Double
    Dim initialET As Double
    Dim initialEL As Double
    Dim sheet1 As String
    Dim sheet2 As String
    Dim stresscheckyesno As String
    'Crack width for BS
    Dim crackcheckyesno As String

    ''**********For USER DEFINED COMBINATION CHECK********
    Dim UMCyesno As String
    'Crack width for IRC
    Dim crackcheckIRCyesno As String


    Dim Ptofind As Double
    Dim Mtofind As Double
    Dim UMC2resultP() As Double
    Dim UMC2resultMLU() As Double
    Dim UMC2resultMTU() As Double
    Dim UMC2resultan() As Double

    Dim PUMC() As Double
    Dim MLUMC() As Double
    Dim MTUMC() As Double
    Dim maxstrainconc As Double
    ''' <summary>
    ''' Fixed bound 100 gives 101 elements, indices 0 to 100, so a curve can hold at most 101
    ''' strain–stress pairs; writing index 101 throws IndexOutOfRangeException.
    ''' </summary>
    Dim strainconc(100) As Double
    Dim stressconc(100) As Double
    Dim straincompsteel(100) As Double
    Dim stresscompsteel(100) As Double
    Dim straintensteel(100) As Double
    Dim stresstensteel(100) As Double
    Dim Pult() As Double
    Dim Mult() As Double
    Dim PNMult() As Double
    Dim MNMult() As Double
    Dim Pointult As Integer
    Dim UMCCGX As Double
    Dim UMCCGX2 As Double
    Dim UMCCGY As Double
    Dim UMCILT As Double
    Dim UMCILL As Double
    Dim UMCITT As Double

    Dim MLtofind As Double
    Dim MTtofind As Double
    Dim NMchartyesno As String
    Dim UMC2yesno As String
    Dim resistancefactorchart(,) As Double
    Dim resistancefactorMMuratio() As Double
    Dim resistancefactorPMchart() As Double
    Dim resistancefactorMLMTchart() As Double
    Dim NMpoints() As Integer
    Dim NMtheta() As Double
    Dim PNMultresult(,) As Double
    Dim MNMultresult(,) As Double
    Dim maxstrainsteel As Double
    Dim maxstrainconc_temp As Double
    Dim MxMyAxialload() As Double
    Dim MxxMyypoint() As Integer
    ''' <summary>
    ''' Three-dimensional and unsized; it needs a ReDim with all three bounds before use.
    ''' </summary>
    Dim MxMyultresult(,,) As Double
    Dim EndAnalysis As String
    Dim verify As String
    Dim lever_arm As Double
    Dim lever_arm_XX As Double
    Dim lever_arm_YY As Double

    'FOR CRACK WIDTH CHECK AS PER IRC 112-2011
    Dim crack_IRC As Double
    Dim mcracktype_IRC As String
    Dim mcrack_IRC As Double
    Dim mdashcrack_IRC As Double
    Dim fcteff_IRC As Double
    Dim cover_IRC As Double
    Dim IRC_kt As Double
    Dim k1_IRC As Double
    Dim equiv_dia As Double
    Dim Concrete_area As Double
    Dim Pcrack_IRC() As Double
    Dim MLcrack_IRC() As Double
    Dim MTcrack_IRC() As Double
    '' New results
    Dim IRC_CrackResult_h() As Double
    Dim IRC_CrackResult_d() As Double
    Dim IRC_CrackResult_x() As Double
    Dim IRC_CrackResult_hceff() As Double
    Dim IRC_CrackResult_As() As Double
    Dim IRC_CrackResult_Aceff() As Double
    Dim IRC_CrackResult_Reinfarea() As Double
    Dim IRC_CrackResult_barstrain() As Double
    Dim IRC_CrackResult_barstress() As Double
    Dim IRC_CrackResult_kt() As Double
    Dim IRC_CrackResult_fcteff() As Double
    Dim IRC_CrackResult_Modratio() As Double
    Dim IRC_CrackResult_straindiff() As Double
    Dim IRC_CrackResult_min_straindiff() As Double
    Dim IRC_CrackResult_cover() As Double
    Dim IRC_CrackResult_eq_diaofbar() As Double
    Dim IRC_CrackResult_spacinglimit() As Double
    Dim IRC_CrackResult_actualspacing() As Double
    Dim IRC_CrackResult_k1() As Double
    Dim IRC_CrackResult_k2() As Double
    Dim IRC_CrackResult_crackspacing() As Double
    Dim IRC_CrackResult_crackwidth() As Double

    Dim stress_strain_curve_read As Boolean
    Dim curve_select As String
    Dim per_dist1 As Double
    Dim per_dist2 As Double
    Dim min_per_dist As Double
    Dim clearcover_error_thrown As Boolean
    'For Zooming
    Dim selection As New System.Drawing.Rectangle
    Dim m_Drawing As Boolean = False
    Dim m_PanStartPoint As Point
    Dim m_PanEndPoint As New Point
    ''' <summary>
    ''' Only this flag starts True, so before any user choice the square selection mode is the
    ''' active one and the line mode is off.
    ''' </summary>
    Dim square_click As Boolean = True
    Dim line_click As Boolean = False
    ''' <summary>
    ''' Bound 1 gives two Point slots, indices 0 and 1, both starting at (0, 0).
    ''' </summary>
    Dim points(1) As Point
    Dim crop_X As Double, crop_Y As Double, crop_width As Double, crop_height As Double
    ''' <summary>
    ''' Structure fields, so both points start at (0, 0) and old_modifier at zero until assigned.
    ''' </summary>
    Dim focus_point As Point, old_focus_point As Point, old_modifier As Double

    ''' <summary>
    ''' VB runs the field initializers above before the body of this constructor, so pens, fonts,
    ''' lists and flags already hold their values when InitializeComponent is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' components stays Nothing when no component was added to the container, so it is
            ' checked first; during finalization (disposing False) managed objects are not
            ' touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call always runs last and passes the same flag, so the base form releases
            ' its own resources whichever branch ran.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
