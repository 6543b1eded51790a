' Runs a structural analysis driven from an Excel workbook, keeping every intermediate array as a
' form field shared by the steps. Structuralanalysisvbnet is the entry point. It takes the Excel
' application from Start and switches calculation to manual. It reads option cells, then calls
' sizing, input, element-break, stiffness, load, solve and output steps in a fixed order, logging
' progress to Start's status box. The redim routines size the shared arrays in stages: first to
' fixed bounds of 10000, then to counts reached during the run. redimend releases them when the
' program is about to close. A licence check gates the graphics window.
Imports Aladdin.HASP
Imports Microsoft.Office.Interop.Excel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button

    Public excelfile As String
    Public excelfilepath As String
    ''' <summary>
    ''' Assigned from Start.oXl at the start of each analysis run, so copytoexcel and path only work
    ''' once Structuralanalysisvbnet has begun.
    ''' </summary>
    Public oXl As Application 'COrresponds to MS-Excel Application
    Public oWB As Workbook ' COrresponds to Work Book

    ''' <summary>
    ''' redim1 first gives these 10001 rows, and redim3 may later reallocate them to the actual
    ''' counts; the column ranges, 0 to 2 for element and 0 to 3 for node, come from those ReDim
    ''' statements.
    ''' </summary>
    Public element(,) As Integer
    Public node(,) As Double
    Public renode() As Integer ' redundant node
    Public reelement() As Integer ' redundant element
    Public exnode() As Integer ' extra node
    Public exelement() As Integer ' extra element
    Public maxelement1 As Integer
    Public maxelemnos As Integer ' maximum element no in system
    Public maxnodenos As Integer ' maximum node no in system
    Public maxnode1 As Integer ' maximum node no 
    Public maxnodeno As Integer ' maximum node no (Break condition added)
    Public maxelementno As Integer 'maximum element no (Break condition Adde)
    Public supportnode() As Integer ' SuppoprtNode()
    Public membertype() As String ' MemberType()
    Public breakedelempart(,) As Integer
    Public beta() As Double
    Private sectionno(,) As Integer
    Private breakno As Integer
    Private breaknotap As Integer

    Private noofparts() As Integer ' NoOfParts()
    Private supportforce(,,) As Double ' SupportForce(,,)
    Private FEF(,) As Double ' FEF(,)
    Private settlementcase(,,) As Double ' SettlmentCase(,,)
    Private E() As Double
    Private G() As Double
    Private Iz() As Double
    Private Ix() As Double
    Private Iy() As Double
    Private v() As Double
    Private den() As Double
    Private l() As Double
    Private A(,) As Double
    Private Ay() As Double
    Private Az() As Double
    Private material(,) As Double
    Private section(,) As Double
    Private groupnode(,) As Integer
    Private groupelem(,) As Integer
    Private groupname() As String

    Public maximumloadcasenos As Integer
    Private maxbreak As Integer
    Private checkshear As String
    Private checkgraph As String
    Private checkout As String
    Private tfinal(,,) As Double
    Private tfinalinv(,,) As Double
    Private k(,,) As Double
    Private Kinitial(,,) As Double
    Private klink(,,) As Double

    ''' <summary>
    ''' These counters live at class level rather than as locals, so a routine looping over i, j or
    ''' z changes the value other routines see; redim5 declares its own local z, which hides this
    ''' one.
    ''' </summary>
    Private i As Integer
    Private j As Integer
    Private z As Integer
    Private node1 As Integer
    Private node2 As Integer
    Public Maxloadcase As Integer
    Public noofsupport As Integer
    Private linknode(,) As Integer
    Private nooflink As Integer
    Private betalink() As Double
    ''' <summary>
    ''' Fixed at 0 to 10000 at declaration and not touched by any redim routine, unlike linknode and
    ''' betalink, which redimlink sizes from nooflink.
    ''' </summary>
    Private linkid(10000) As Integer
    Private tlinkfinal(,,) As Double
    Private tlinkinv(,,) As Double
    Private klinkinitial(,,) As Double
    Private linktype() As String

    Private Sheet1 As String
    Private Sheet2 As String
    Private Sheet3 As String
    Private Phi As Double
    Private forcelink(,,) As Double
    Private springvalue() As Double

    Private FEFElem(,,) As Double
    Private T(,) As Double
    Private Kfactor(,) As Double
    Private FEFglobal(,,) As Double
    Private desettleElem(,,) As Double
    Private grouplink(,) As Integer
    Private verify As String

    '/******** Required for auto update code ********

    Public loadcasenames() As String
    Public casenames() As String
    Public force(,,) As Double
    Public finalforce(,,,) As Double
    Public reaction(,,) As Double
    ''' <summary>
    ''' Fixed at 0 to 5000 at declaration; like the comb arrays below it, it is neither resized nor
    ''' erased by the redim routines.
    ''' </summary>
    Private settlecaseindex(5000) As Integer
    Public maxnoofcomb As Integer
    Public combforces(,,,,) As Double
    Public combforcelink(,,,,) As Double
    Public combreaction(,,,) As Double
    Public combdisplacements(,,,) As Double
    Private finalforcelink(,,,) As Double
    Public displacements(,,) As Double
    '/************************************************
    Public combname(1000) As String
    Private maxminname(12) As String
    Private maxmindisp(12) As String
    Private maxminreac(12) As String
    Public combindexno(1000) As Integer
    Public combinvindex(5000) As Integer


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub

    ''' <summary>
    ''' Runs the same licence check as the end of an analysis before showing the graphics window.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        graphicshow()
    End Sub

    ''' <summary>
    ''' Logs in to the licensing key for the feature id held in Start.fid_str and records the
    ''' outcome only in verify, which graphicshow reads afterwards.
    ''' </summary>
    Sub license_str_check()

        Dim myFeature As HaspFeature
        myFeature = HaspFeature.FromFeature(Start.fid_str)

        Dim myVendorCode As String
        myVendorCode = "YOUR_HASP_VENDOR_CODE"

        Dim status As HaspStatus
        ' A new Hasp object is created on every call, so each check is a fresh login rather than a
        ' reused session.
        status = New Hasp(myFeature).Login(myVendorCode)

        ' Missing key and missing feature get their own messages; any other failure shows the
        ' status name. All three put the numeric status code in the title bar.
        If status <> HaspStatus.StatusOk Then
            If status = HaspStatus.ContainerNotFound Then
                MsgBox("Sentinel protection key no longer available. Aborting..", MsgBoxStyle.Critical, "Licensing Error: " & CInt(status))
            ElseIf status = HaspStatus.FeatureNotFound Then
                MsgBox("This feature is not available in your subscription." & vbNewLine & "Please contact your System administartor.", MsgBoxStyle.Critical, "Licensing Error: " & CInt(status))
            Else
                Dim sLicErr As String = status.ToString & " Aborting.."
                MsgBox(sLicErr, MsgBoxStyle.Critical, "Licensing Error: " & CInt(status))
            End If
            verify = "Error"
        Else
            'Login succesfull.
            verify = "Fine"
        End If

    End Sub

    ''' <summary>
    ''' The graphics window opens only when the check just made set verify to "Fine"; on any login
    ''' failure the user sees only the error box.
    ''' </summary>
    Sub graphicshow()

        license_str_check()

        If verify = "Fine" Then
            Graphic.Show()
        End If

    End Sub

    ''' <summary>
    ''' Embeds the image file at Graphic.picpath on the second sheet, at 100 points from the left
    ''' and top, with width b and height h. The False/True arguments make Excel store a copy rather
    ''' than a link, and the function always returns 1.
    ''' </summary>
    Function copytoexcel(ByVal b, ByVal h) As Object
        Dim cout As Bitmap
        cout = Graphic.graphicout
        Dim picpath1 As String = Graphic.picpath
        oXl.Sheets(2).Shapes.AddPicture(picpath1, False, True, 100, 100, b, h)
        copytoexcel = 1
    End Function

    ''' <summary>
    ''' Returns the folder of the active workbook; with no As clause the result is typed Object.
    ''' </summary>
    Function path()
        path = oXl.ActiveWorkbook.Path
    End Function

    ''' <summary>
    ''' Each step fills fields that the next step reads, so the order of calls below must be kept.
    ''' </summary>
    Public Sub Structuralanalysisvbnet()
        oXl = Start.oXl
        ' Manual calculation stops Excel from recalculating while the analysis writes cells; both
        ' exit paths set it back to automatic.
        oXl.Calculation = XlCalculation.xlCalculationManual
        Start.statusStart.Text = "Analyzing..."
        Start.txbStatus.Text = "--------------->> Starting Up Structural Analysis <<---------------"
        Start.txbStatus.AppendText(Environment.NewLine & "NOTE: Do not Click on MS-Excel, Until the Program is working!!!!!")
        Start.txbStatus.AppendText(Environment.NewLine & "Start Time -->> " & TimeOfDay)
        Sheet1 = Start.input_sheet
        Sheet3 = Sheet1
        Sheet2 = Start.output_sheet
        oXl.Sheets(Sheet1).Range("STATUS").Value = "ANALYSING"

        Phi = Math.PI
        ' These are fields, so they are reset on every run instead of keeping values from an
        ' earlier analysis.
        breakno = 2
        breaknotap = 10

        checkshear = oXl.Sheets(Sheet1).Range("SDPShdefcheck").Value

        ' checkout becomes "Yes" when the program is set to close or the SDPGraphcheck cell reads
        ' "Yes", and checkgraph is its opposite. For example, close_program False and
        ' SDPGraphcheck "No" give checkout "No" and checkgraph "Yes", so the run ends by showing
        ' graphics.
        If Start.close_program = True Then
            checkout = "Yes"
        Else
            checkout = "No"
        End If
        If oXl.Sheets(Sheet1).Range("SDPGraphcheck").Value = "Yes" Then
            checkout = "Yes"
        End If

        If checkout = "Yes" Then
            checkgraph = "No"
        Else
            checkgraph = "Yes"
        End If

        ' redim1 must come first: it allocates the input arrays and zeroes every counter the
        ' reading steps build on.
        redim1()
        Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Structure Data -- " & TimeOfDay)
        INPUTDATA()
        Start.txbStatus.AppendText(Environment.NewLine & "-->> Read Structure Data -- " & TimeOfDay)
        evaluateinitialbeta()

        elementbreak()
        Start.txbStatus.AppendText(Environment.NewLine & "-->> Forming Stiffness Matrix -- " & TimeOfDay)
        'auto update code
        loadcasenaming()
        'auto update code
        redim2()
        ' The same checkshear flag picks the matching force routine below, which keeps matrix
        ' preparation and force generation on the same formulation.
        If checkshear = "Yes" Then
            matrixpreparation()
        Else
            matrixpreparationwithoutsheardeform()
        End If



        Start.txbStatus.AppendText(Environment.NewLine & "-->> Applying Loads -- " & TimeOfDay)
        FEFNodalloadmatrix()
        Settlementanalysismatrix()
        FEFElemloadmatrix()


        Start.txbStatus.AppendText(Environment.NewLine & "-->> Solving Simultaneous Equations -- " & TimeOfDay)
        Stiffnessmatrix()
        If checkshear = "Yes" Then
            forcegeneration()
        Else
            forcegenerationwithoutsheardefor()
        End If

        Start.txbStatus.AppendText(Environment.NewLine & "-->> Preparing Output -- " & TimeOfDay)
        summarygeneration()
        Output()

        Start.txbStatus.AppendText(Environment.NewLine & "-->> Analysis Successfully Completed -- " & TimeOfDay)
        Start.txbStatus.AppendText(Environment.NewLine & "Completion Time -->> " & TimeOfDay)
        Start.statusStart.Text = "Completed..."

        ' This exit skips redimend and leaves Start open, so every array stays filled after the
        ' graphics window appears.
        If checkout = "No" Then

            oXl.Visible = True
            oXl.Calculation = XlCalculation.xlCalculationAutomatic
            graphicshow()
            oXl.Sheets(Sheet1).Range("STATUS").Value = "DONE"
            Dim DateandTime As String
            ' Assigning DateTime.Now to a String formats it with the current culture, so the stamp
            ' written to the sheet follows the machine's regional settings.
            DateandTime = DateTime.Now
            oXl.Sheets(Sheet1).Range("STATUS").Offset(2, 0).Value = "Last Analyzed : " & DateandTime

            Exit Sub
        End If
        ' Arrays are released only on the closing path, just before Start closes.
        redimend()
        oXl.Calculation = XlCalculation.xlCalculationAutomatic

        Start.txbStatus.AppendText(Environment.NewLine & "-->> Closing the Program. -- " & TimeOfDay)
        oXl.Sheets(Sheet1).Range("STATUS").Value = "DONE"
        Dim DateandTime1 As String
        DateandTime1 = DateTime.Now
        oXl.Sheets(Sheet1).Range("STATUS").Offset(2, 0).Value = "Last Analyzed : " & DateandTime1

        oXl.Visible = True
        oXl.Calculation = XlCalculation.xlCalculationAutomatic
        Start.Close()
    End Sub

    ''' <summary>
    ''' Allocates fixed-size working arrays before any counts are known and zeroes the counters, so
    ''' a second run starts from empty arrays.
    ''' </summary>
    Sub redim1()
        ReDim E(10000), G(10000), Iz(10000), Ix(10000), Iy(10000), v(10000), den(10000)
        ReDim A(10000, 2), Ay(10000), Az(10000), l(10000)
        ReDim element(10000, 2), sectionno(10000, 2)
        ReDim membertype(10000)
        ReDim beta(10000)
        ReDim node(10000, 3)
        ReDim supportnode(10000)

        ' Each group table is 201 by 10001 Integers, about 2,010,201 entries or roughly 8 MB, and
        ' there are three of them.
        ReDim groupnode(200, 10000)
        ReDim groupelem(200, 10000)
        ReDim grouplink(200, 10000)
        ReDim groupname(200)

        ReDim renode(10000)
        ReDim reelement(10000)
        ReDim exnode(10000) ' extra node
        ReDim exelement(10000) ' extra element

        ReDim material(100, 5)
        ReDim section(100, 10)
        ReDim breakedelempart(10000, 25)

        ReDim casenames(1000)

        Maxloadcase = 0
        maxelementno = 0
        maxnodeno = 0
        maxelemnos = 0
        maxnodenos = 0
        maxnode1 = 0
        maxelement1 = 0
        noofsupport = 0
        nooflink = 0
        maximumloadcasenos = 0
    End Sub

    ''' <summary>
    ''' With maxnodeno 4 and maximumloadcasenos 2, FEF becomes FEF(24, 2), rows 0 to 24, and
    ''' settlementcase gets 5 by 3 by 7 slots.
    ''' </summary>
    Sub redim2()
        ReDim settlementcase(maxnodeno, maximumloadcasenos, 6)
        ReDim FEF(6 * maxnodeno, maximumloadcasenos)
    End Sub

    ''' <summary>
    ''' ReDim without Preserve discards the current contents, so anything stored in these arrays
    ''' before this call is lost and must be read again.
    ''' </summary>
    Sub redim3()
        ReDim E(maxelementno), G(maxelementno), Iz(maxelementno), Ix(maxelementno), Iy(maxelementno), v(maxelementno), den(maxelementno)
        ReDim A(maxelementno, 2), Ay(maxelementno), Az(maxelementno), l(maxelementno)
        ReDim element(maxelementno, 2)
        ReDim membertype(maxelementno)
        ReDim beta(maxelementno)
        ReDim node(maxnodeno, 3)
    End Sub

    ''' <summary>
    ''' Every per-element array uses indices 0 to 12, so a 12-by-12 block numbered from 1 fits with
    ''' row and column 0 spare.
    ''' </summary>
    Sub redim4()
        ReDim k(maxelementno, 12, 12)
        ReDim Kinitial(maxelementno, 12, 12)
        ReDim tfinal(maxelementno, 12, 3)
        ReDim tfinalinv(maxelementno, 12, 3)
        ReDim T(maxelementno, 9)
        ReDim Kfactor(maxelementno, 8)
        ReDim FEFglobal(maxelementno, 12, maximumloadcasenos)
        ReDim FEFElem(maxelementno, 12, maximumloadcasenos)
        ReDim desettleElem(maxelementno, 12, maximumloadcasenos)
        ReDim force(maxelementno, 12, maximumloadcasenos)
    End Sub

    ''' <summary>
    ''' Copies names 1 to maximumloadcasenos into loadcasenames and then frees casenames. With 3
    ''' cases, loadcasenames runs 0 to 3, and entry 0 is left empty.
    ''' </summary>
    Sub redim5()
        ReDim loadcasenames(maximumloadcasenos)
        ReDim supportforce(maxnodeno, 6, maximumloadcasenos)
        For z As Integer = 1 To maximumloadcasenos
            loadcasenames(z) = casenames(z)
        Next

        Erase casenames
    End Sub

    ''' <summary>
    ''' Sized from maxnodenos, not maxnodeno, so it depends on whichever step sets that counter.
    ''' </summary>
    Sub redim6()
        ReDim springvalue(6 * maxnodenos)
    End Sub

    ''' <summary>
    ''' All three link arrays take their row count from nooflink, which redim1 resets to zero.
    ''' </summary>
    Sub redimlink()
        ReDim klink(nooflink, 12, 12)
        ReDim linknode(nooflink, 2)
        ReDim betalink(nooflink)
    End Sub
    ''' <summary>
    ''' Erase sets each array to Nothing, so any later use before redim1 runs again fails. Public
    ''' results such as displacements, reaction and the comb arrays are not in this list and keep
    ''' their contents.
    ''' </summary>
    Sub redimend()
        Erase E
        Erase G
        Erase Iz
        Erase Ix
        Erase Iy
        Erase v
        Erase den
        Erase A
        Erase Ay
        Erase Az
        Erase l
        Erase element
        Erase sectionno
        Erase membertype
        Erase beta
        Erase node
        Erase klink
        Erase supportnode
        Erase linknode
        Erase betalink
        Erase groupnode
        Erase groupelem
        Erase groupname
        Erase grouplink
        Erase renode
        Erase reelement
        Erase exnode
        Erase exelement
        Erase material
        Erase section
        Erase breakedelempart
        Erase settlementcase
        Erase FEF
        Erase k
        Erase Kinitial
        Erase tfinal
        Erase tfinalinv
        Erase FEFglobal
        Erase FEFElem
        Erase desettleElem
        Erase force
        Erase Kfactor
        Erase T
        Erase supportforce
        Erase springvalue
    End Sub
End Class
