' Holds helper members of the Start form. One routine rounds the corner between two line segments
' with a circular arc of a given radius and returns the y value for an x along that path. A
' license check compares the processor ID and OS version with fixed pairs and then with a validity
' window, and a notification mail reports details about the machine and user. getCPU_ID, OSversion
' and IsOnline feed both of those routines. The workbook close routines share the oXl and oWB
' fields and clear them when done.
Imports System.Net.Mail
Imports System.IO
Imports Microsoft.Office.Interop
Imports excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Net.NetworkInformation
Imports System.Net
Imports System.Management
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Mime.MediaTypeNames
Imports Microsoft.Win32
Imports System.Security.Cryptography


Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents is needed so the Handles clauses on the LinkLabel click handlers below can attach
    ''' to these controls.
    ''' </summary>
    Friend WithEvents LinkLabel1 As Global.System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As Global.System.Windows.Forms.LinkLabel


    ''' <summary>
    ''' Returns the y value at x along a path that runs from (x1,y1) toward the corner (x2,y2), then
    ''' on to (x3,y3), with the corner replaced by an arc of the given radius. It returns Nothing if
    ''' x lies outside every range. The slopes and their negative reciprocals are used as finite
    ''' numbers, so neither segment may be vertical or horizontal.
    ''' </summary>
    Public Function curve_coordinate(x As Object, x1 As Object, y1 As Object, x2 As Object, y2 As Object, x3 As Object, y3 As Object, radius As Object)
        Dim m1, m2, c1, c2 As Double
        Dim xamat(0 To 3), yamat(0 To 3) As Double
        m1 = (y2 - y1) / (x2 - x1)
        m2 = (y2 - y3) / (x2 - x3)

        c1 = y2 - m1 * x2
        c2 = y2 - m2 * x2
        Dim perpendicularSlope1, perpendicularSlope2 As Double
        Dim perpendicularIntercept1, perpendicularIntercept2 As Double
        Dim centerX As Double
        Dim xval1, yval1, xval2, yval2 As Double
        Dim qs As Integer
        perpendicularSlope1 = -1 / m1
        perpendicularSlope2 = -1 / m2

        qs = 0
        ' A line parallel to y = m*x + c at distance r has intercept c ± r*sqrt(1+m^2). Solving
        ' where the offset lines meet, m1*x + c1' = m2*x + c2', gives x = (c1'-c2')/(m2-m1). The
        ' four sign combinations give four candidate arc centres. For example, with (1,1), (3,3),
        ' (5,1) and radius 1, case 1 gives the centre (3, 1.586).
        xamat(qs) = (c1 + (radius * (1 + m1 ^ 2) ^ 0.5)) - (c2 + (radius * (1 + m2 ^ 2) ^ 0.5))
        xamat(qs) = xamat(qs) / (m2 - m1)
        yamat(qs) = m1 * xamat(qs) + c1 + (radius * (1 + m1 ^ 2) ^ 0.5)
        qs = 1
        xamat(qs) = (c1 - (radius * (1 + m1 ^ 2) ^ 0.5)) - (c2 - (radius * (1 + m2 ^ 2) ^ 0.5))
        xamat(qs) = xamat(qs) / (m2 - m1)
        yamat(qs) = m1 * xamat(qs) + c1 - (radius * (1 + m1 ^ 2) ^ 0.5)
        qs = 2
        xamat(qs) = (c1 - (radius * (1 + m1 ^ 2) ^ 0.5)) - (c2 + (radius * (1 + m2 ^ 2) ^ 0.5))
        xamat(qs) = xamat(qs) / (m2 - m1)
        yamat(qs) = m1 * xamat(qs) + c1 - (radius * (1 + m1 ^ 2) ^ 0.5)
        qs = 3
        xamat(qs) = (c1 + (radius * (1 + m1 ^ 2) ^ 0.5)) - (c2 - (radius * (1 + m2 ^ 2) ^ 0.5))
        xamat(qs) = xamat(qs) / (m2 - m1)
        yamat(qs) = m1 * xamat(qs) + c1 + (radius * (1 + m1 ^ 2) ^ 0.5)


        ' Each candidate centre drops a perpendicular onto each line, and the foot of that
        ' perpendicular is a tangent point. A tangent point is kept only if it lies on its
        ' segment. A later candidate that qualifies overwrites an earlier one.
        For qs = 0 To 3
            perpendicularIntercept1 = yamat(qs) - perpendicularSlope1 * xamat(qs)
            perpendicularIntercept2 = yamat(qs) - perpendicularSlope2 * xamat(qs)

            ' Calculate the coordinates of the perpendiculars intersection points
            Dim IntersectionPointX1 As Double = (c1 - perpendicularIntercept1) / (perpendicularSlope1 - m1)
            Dim IntersectionPointX2 As Double = (c2 - perpendicularIntercept2) / (perpendicularSlope2 - m2)
            Dim IntersectionPointY1 As Double = m1 * IntersectionPointX1 + c1
            Dim IntersectionPointY2 As Double = m2 * IntersectionPointX2 + c2

            ' A point lies on the segment when its distances to both ends add up to the segment
            ' length. Both sides are rounded to 10 decimals so that floating-point noise still
            ' counts as a match.
            Dim distancefrompoint1 As Double = ((IntersectionPointX1 - x1) ^ 2 + (IntersectionPointY1 - y1) ^ 2) ^ 0.5
            Dim distancefrompoint2 As Double = ((IntersectionPointX1 - x2) ^ 2 + (IntersectionPointY1 - y2) ^ 2) ^ 0.5

            If Math.Round(CDbl(((x1 - x2) ^ 2 + (y1 - y2) ^ 2) ^ 0.5), 10) = Math.Round(distancefrompoint1 + distancefrompoint2, 10) Then
                xval1 = IntersectionPointX1
                yval1 = IntersectionPointY1
            End If

            distancefrompoint1 = ((IntersectionPointX2 - x3) ^ 2 + (IntersectionPointY2 - y3) ^ 2) ^ 0.5
            distancefrompoint2 = ((IntersectionPointX2 - x2) ^ 2 + (IntersectionPointY2 - y2) ^ 2) ^ 0.5

            If Math.Round(CDbl(((x3 - x2) ^ 2 + (y3 - y2) ^ 2) ^ 0.5), 10) = Math.Round(distancefrompoint1 + distancefrompoint2, 10) Then
                xval2 = IntersectionPointX2
                yval2 = IntersectionPointY2
            End If
        Next

        ' The x values start at 0 and stay 0 when no tangent point qualifies, so 0 acts as "not
        ' found" here. An endpoint or tangent point at exactly x = 0 therefore disables its
        ' branch. In the example, xval1 = 2.293, so x = 2 interpolates to 1 + 1.293*1/1.293 = 2.
        If x >= x1 And x <= xval1 And x1 <> 0 And xval1 <> 0 Then
            curve_coordinate = y1 + (yval1 - y1) * (x - x1) / (xval1 - x1)
        ElseIf x >= xval2 And x <= x3 And x3 <> 0 And xval2 <> 0 Then
            curve_coordinate = yval2 + (y3 - yval2) * (x - xval2) / (x3 - xval2)
        ElseIf x > xval1 And x < xval2 And xval1 <> 0 And xval2 <> 0 Then

            ' Between the tangent points, the centre is rebuilt where the two perpendiculars
            ' through the tangent points cross. In the example they cross at (3, 1.586).
            perpendicularIntercept1 = yval1 - perpendicularSlope1 * xval1
            perpendicularIntercept2 = yval2 - perpendicularSlope2 * xval2
            centerX = (perpendicularIntercept1 - perpendicularIntercept2) / (perpendicularSlope2 - perpendicularSlope1)
            Dim centerY As Double = perpendicularSlope1 * centerX + perpendicularIntercept1

            ' The circle gives two y values for each x, the upper and lower halves of the arc.
            Dim sadi As Double = centerY + (radius ^ 2 - (x - centerX) ^ 2) ^ 0.5
            Dim rety As Double = centerY - (radius ^ 2 - (x - centerX) ^ 2) ^ 0.5

            ' The half nearer the corner y2 is the one that faces the corner. In the example at x
            ' = 3, the candidates are 2.586 and 0.586, so 2.586 is returned.
            If Math.Abs(rety - y2) < Math.Abs(sadi - y2) Then
                curve_coordinate = rety
            Else
                curve_coordinate = sadi
            End If
        End If
        Return curve_coordinate


    End Function

    ''' <summary>
    ''' Sets the form-level verify field to "Fine" or "Error" in two stages. The first stage checks
    ''' the hardware and OS match, and the second checks the date window. A failure hides Button1,
    ''' Button4 and txbFilename and writes a reason to txbStatus.
    ''' </summary>
    Public Sub licensecheck()

        ''This subroutine verifies whether the license is detected, valid or not.'''
        ''The list of Processor/CPU Id is stored and thereafter verified''

        ''Add the array of Processor Id's to this string''

        Dim CpuID, OSID As String


        Dim CPCODE As String = "BFEBFBFF000306A9"
        Dim OSCODE As String = "6.1.7601.65536"


        CPCODE = "BFEBFBFF00020655"
        OSCODE = "6.1.7600.0"


        Dim CPCODE2 As String = "BFEBFBFF000206A7"
        Dim OSCODE2 As String = "6.1.7601.65536"
        Dim oldTime As Date
        Dim futureTime As Date
        Dim nowTime As Date

        oldTime = CDate("19/09/2014")
        futureTime = CDate("19/12/2014")
        lblPeriod.Text = "License Valid Upto " & futureTime
        CpuID = getCPU_ID()
        OSID = OSversion()

        nowTime = Today


        Dim verify_net As String
        verify_net = IsOnline()

        ''Just Set the visibility of the label to False for noting to happen'''
        lblPeriod.Visible = False
        verify_net = True

        ' A machine passes only if both its CPU ID and OS version match one of the two fixed
        ' pairs, compared as exact strings.
        If (((CpuID = CPCODE) And (OSID = OSCODE)) Or ((CpuID = CPCODE2) And (OSID = OSCODE2))) And verify_net = True Then
            verify = "Fine"

        Else
            ''License Not detected'''
            verify = "Error"
            Button1.Visible = False
            Button4.Visible = False

            txbFilename.Visible = False
            If verify_net = False Then
                Label1.Text = "Internet Connection Not Found."
                txbStatus.AppendText(Environment.NewLine + "-->> Internet Connection Is required To run this Software.")
            Else
                Label1.Text = "License Status"
                txbStatus.AppendText(Environment.NewLine + "-->> License Not detected On this machine.")
                txbStatus.AppendText(Environment.NewLine + "-->> Please contact Administrator Or the Software Distributor/Owner.")
                statusStart.Text = "License Not detected"

            End If

        End If

        ' The current date must be after the start date and no later than the end date. A failure
        ' in the first stage leaves verify as "Error", so this branch also runs and appends its
        ' own messages after the first ones.
        If verify = "Fine" And (nowTime <= futureTime) And (nowTime > oldTime) Then
            verify = "Fine"
        Else

            verify = "Error"
            Button1.Visible = False
            Button4.Visible = False

            txbFilename.Visible = False
            If verify_net = False Then
                Label1.Text = "Internet Connection Not Found."
                txbStatus.AppendText(Environment.NewLine + "-->> Internet Connection Is required To run this Software.")
            Else
                Label1.Text = "License Status"
                txbStatus.AppendText(Environment.NewLine + "-->> License has Expired.")
                txbStatus.AppendText(Environment.NewLine + "-->> Please contact Administrator Or the Software Distributor/Owner.")
                statusStart.Text = "License Expired"

            End If

        End If
    End Sub

    ''' <summary>
    ''' Sends one plain-text message with the key, license and machine details. Any failure to build
    ''' or send the message is swallowed by the empty Catch.
    ''' </summary>
    Public Sub sendmail()

        Dim network As String
        network = IsOnline()

        Dim username As String
        username = ""

        If network Then
            If (TypeOf My.User.CurrentPrincipal Is Global.System.Security.Principal.WindowsPrincipal) Then
                username = Split(My.User.Name, "\")(1)
            End If

            Dim hostname As String
            hostname = Dns.GetHostName()

            Dim localhost As String
            ' Takes the first address the host resolves to, which may be IPv4 or IPv6, depending
            ' on the order the resolver returns them in.
            localhost = Dns.GetHostEntry(hostname).AddressList(0).ToString

            Try
                Dim sMailClient As New SmtpClient
                Dim sMailMessage As New MailMessage

                sMailClient.UseDefaultCredentials = False
                sMailClient.Credentials = New System.Net.NetworkCredential("notify@mailer.example", "<SMTP_PASSWORD>")

                sMailClient.Port = 587
                sMailClient.EnableSsl = True
                sMailClient.Host = "smtp.gmail.com"

                sMailMessage = New MailMessage()
                sMailMessage.From = New MailAddress("notify@mailer.example")
                sMailMessage.To.Add("licensing@vendor.example")
                sMailMessage.Subject = License_period + " TALDANEX-Login " + company_name
                sMailMessage.IsBodyHtml = False
                sMailMessage.Body = "Company Name is: " + company_name + vbCrLf _
                                  + "Time of Dongle is:" & key_time & vbCrLf _
                                  + "System Time is:" & Date.Now & vbCrLf _
                                  + "Key Id is:" + key_id + vbCrLf _
                                  + "License Period is:" + License_period + vbCrLf _
                                  + "MAC Address is:" + getMacAddress() + vbCrLf _
                                  + "Processor/CPU ID is:" + getCPU_ID() + vbCrLf _
                                  + "Operating System Version is:" + OSversion() + vbCrLf _
                                  + "User Name is:" + username + vbCrLf _
                                  + "Host Name  is:" + hostname + vbCrLf _
                                  + "IP address is:" + localhost


                sMailClient.Send(sMailMessage)
                ' The counter is raised only after Send returns without throwing, and it wraps so
                ' that it cycles from 1 to 10000. For example, 10000 resets to 0 and then becomes
                ' 1.
                If My.Settings.Count = 10000 Then
                    My.Settings.Count = 0
                End If
                My.Settings.Count += 1
                My.Settings.Save()

            Catch ex As Exception
            End Try
        Else
            Label1.Text = "Internet Connection not Found."
            txbStatus.AppendText("-->> Internet Connection is required to run this Software.")
            statusStart.Text = "Internet Connection not Found."
            Button1.Visible = False
            Button4.Visible = False

            txbFilename.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Returns the MAC address of the first IP-enabled adapter that WMI lists, or an empty string
    ''' if there is none.
    ''' </summary>
    Public Function getMacAddress() As String

        Dim mac As String = String.Empty
        Dim mc As New ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim moc As ManagementObjectCollection = mc.GetInstances()
        Dim moitem As ManagementObject
        For Each moitem In moc
            If mac = String.Empty And moitem.Properties("IPEnabled").Value() Then
                mac = moitem.Properties("MacAddress").Value.ToString()
            End If
        Next
        Return mac
    End Function

    ''' <summary>
    ''' Returns the ProcessorId of the first processor that WMI lists. On machines with several
    ''' processors, the rest are ignored.
    ''' </summary>
    Public Function getCPU_ID() As String

        Dim id As String = String.Empty
        Dim mc As New ManagementClass("Win32_Processor")
        Dim moc As ManagementObjectCollection = mc.GetInstances()
        Dim moitem As ManagementObject
        For Each moitem In moc
            If id = String.Empty Then
                id = moitem.Properties("ProcessorId").Value.ToString()
            End If
        Next
        Return id
    End Function
    ''' <summary>
    ''' Returns the full version string, for example 6.1.7601.65536, which licensecheck compares as
    ''' text.
    ''' </summary>
    Public Function OSversion() As String
        Dim osID As String = String.Empty
        osID = My.Computer.Info.OSVersion
        Return osID
    End Function
    ''' <summary>
    ''' Saves and closes the workbook only when both Excel references are set. The form is closed
    ''' even if that step fails.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Try
            If Not IsNothing(oXl) And Not IsNothing(oWB) Then

                closefile()
            End If
        Catch ex As Exception
            MsgBox("Unable to close the Input Excel File. May be it is already closed.", MsgBoxStyle.Information, My.Application.Info.Title)
        End Try

        Me.Close()
    End Sub
    ''' <summary>
    ''' Needs oWB to be set. Clearing both fields afterwards is what lets Button2_Click tell later
    ''' that nothing is open.
    ''' </summary>
    Public Sub closefile()

        oWB.Save()
        oWB.Close()
        oWB = Nothing
        oXl = Nothing
    End Sub
    ''' <summary>
    ''' Closes the workbook and discards its changes. If there is no workbook, it only clears the
    ''' application reference.
    ''' </summary>
    Public Sub closefilewithoutsave()

        If (oWB Is Nothing) Then
            oXl = Nothing
            Return
        End If
        oWB.Close(False)
        oWB = Nothing
        oXl = Nothing
    End Sub
    ''' <summary>
    ''' Treats a successful DNS lookup of a public host name as being online. Any exception, such as
    ''' no network or no resolver, counts as offline.
    ''' </summary>
    Private Function IsOnline() As Boolean
        Try
            Dns.GetHostEntry("www.google.com")
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Using disposes the dialog after its modal ShowDialog returns.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Using AboutBox1 As New AboutBox()
            AboutBox1.fid_def_pass = fid_biax
            AboutBox1.version = current_version_string
            AboutBox1.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Builds the URL from the label text itself, so the text must be a bare host name.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Process.Start(("http://" & Me.LinkLabel1.Text & "/"))
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Process.Start(("mailto:" & Me.LinkLabel2.Text))
    End Sub

    ''' <summary>
    ''' The Unix epoch, marked as UTC so that ToLocalTime and subtraction treat it correctly.
    ''' </summary>
    Public ReadOnly Property Epoch() As Date
        Get
            Return New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
        End Get
    End Property
    ''' <summary>
    ''' Adds the seconds to the UTC epoch and converts the result to local time when asked. For
    ''' example, 86400 gives one day after Epoch, in UTC.
    ''' </summary>
    Public Function FromUnix(ByVal seconds As Integer, ByVal local As Boolean) As Date
        Dim d As Object = Epoch.AddSeconds(seconds)
        If local Then
            d = d.ToLocalTime()
        End If
        Return d
    End Function

    ''' <summary>
    ''' A Local time is converted to UTC first, while Unspecified and Utc values are used as they
    ''' are.
    ''' </summary>
    Public Function ToUnix(ByVal dt As Date) As Integer
        If dt.Kind = DateTimeKind.Local Then
            dt = dt.ToUniversalTime()
        End If

        ' The Double TotalSeconds is converted implicitly to Integer, which rounds to the nearest
        ' whole number. Values beyond the Integer range throw an OverflowException.
        Return (dt - Epoch).TotalSeconds
    End Function
    ''' <summary>
    ''' Hands the menu click to license_summary.
    ''' </summary>
    Private Sub LicenseToolStripMenu_Click(sender As System.Object, e As System.EventArgs) Handles LicenseToolStripMenu.Click
        license_summary()
    End Sub


End Class
