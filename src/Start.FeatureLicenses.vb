' Checks Sentinel HASP licenses for the form's separately licensed features and reads one
' feature's expiry value from the key. Each check routine logs in to the feature whose ID sits in
' its matching fid_ field. It writes the outcome to Label1, txbStatus and statusStart, and sets
' the form-level verify field to "Fine" or "Error". A successful check also adds one to the
' persisted Count setting. license_time_left stands apart: it fetches key information as XML and
' scans it for the given feature's exp_date.
Imports System.Resources
Imports System.Net.Mail
Imports System.Xml
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Feature IDs, each passed to HaspFeature.FromFeature by its own check routine; as Integers
    ''' they hold 0 until assigned.
    ''' </summary>
    Public fid_biax As Integer
    Public fid_str As Integer
    Public fid_basepr As Integer
    Public fid_profile As Integer
    Public fid_reportgen As Integer
    Public fid_tendon_data_gen As Integer

    ''' <summary>
    ''' Logs in to the feature in fid_biax and reports the result; the other check routines below
    ''' repeat this sequence with a different ID field.
    ''' </summary>
    Sub license_biax_check()
        Dim feature1 As Aladdin.HASP.HaspFeature
        Dim status1 As Aladdin.HASP.HaspStatus
        Dim license_str1 = "YOUR_SENTINEL_VENDOR_CODE"
        feature1 = Aladdin.HASP.HaspFeature.FromFeature(fid_biax)
        ' Only the returned status is used; the Hasp object is created just for this call and no
        ' reference to it is kept.
        status1 = New Aladdin.HASP.Hasp(feature1).Login(license_str1)


        If status1 <> Aladdin.HASP.HaspStatus.StatusOk Then
            Me.Label1.Text = "Licensing Error:"
            If status1 = Aladdin.HASP.HaspStatus.KeyNotFound Then
                txbStatus.AppendText("Sentinel protection key no longer available.")
                ' CStr on the enum gives its numeric value, while ToString in the other branch
                ' gives the status name, so the status bar shows a number and the text box shows
                ' either a fixed message or the name.
                statusStart.Text = "Licensing Error: " + CStr(status1)
            Else
                txbStatus.AppendText(status1.ToString)
                statusStart.Text = "Licensing Error: " + CStr(status1)

            End If
            ' verify is a form-level field, so this result stays readable after the routine
            ' returns.
            verify = "Error"

        Else

            verify = "Fine"
            Me.Label1.Text = "Analysis Status"

        End If


        ' The counter rises only on a successful login, and Save writes it to user settings so the
        ' total carries over between runs.
        If verify = "Fine" Then
            My.Settings.Count += 1
            My.Settings.Save()
        End If

    End Sub

    ''' <summary>
    ''' Same check as license_biax_check, applied to the feature ID in fid_basepr.
    ''' </summary>
    Sub license_base_pressure_check()
        Dim feature1 As Aladdin.HASP.HaspFeature
        Dim status1 As Aladdin.HASP.HaspStatus
        Dim license_str1 = "YOUR_SENTINEL_VENDOR_CODE"
        feature1 = Aladdin.HASP.HaspFeature.FromFeature(fid_basepr)
        status1 = New Aladdin.HASP.Hasp(feature1).Login(license_str1)


        If status1 <> Aladdin.HASP.HaspStatus.StatusOk Then
            Me.Label1.Text = "Licensing Error:"
            If status1 = Aladdin.HASP.HaspStatus.KeyNotFound Then
                txbStatus.AppendText("Sentinel protection key no longer available.")
                statusStart.Text = "Licensing Error: " + CStr(status1)
            Else
                txbStatus.AppendText(status1.ToString)
                statusStart.Text = "Licensing Error: " + CStr(status1)
            End If
            verify = "Error"

        Else

            verify = "Fine"
            Me.Label1.Text = "Analysis Status"

        End If
        If verify = "Fine" Then
            My.Settings.Count += 1
            My.Settings.Save()
        End If
    End Sub
    ''' <summary>
    ''' Same check, applied to the feature ID in fid_profile.
    ''' </summary>
    Sub license_profile_check()
        Dim feature1 As Aladdin.HASP.HaspFeature
        Dim status1 As Aladdin.HASP.HaspStatus
        Dim license_str1 = "YOUR_SENTINEL_VENDOR_CODE"
        feature1 = Aladdin.HASP.HaspFeature.FromFeature(fid_profile)
        status1 = New Aladdin.HASP.Hasp(feature1).Login(license_str1)
        If status1 <> Aladdin.HASP.HaspStatus.StatusOk Then
            Me.Label1.Text = "Licensing Error:"
            If status1 = Aladdin.HASP.HaspStatus.KeyNotFound Then
                txbStatus.AppendText("Sentinel protection key no longer available.")
                statusStart.Text = "Licensing Error: " + CStr(status1)
            Else
                txbStatus.AppendText(status1.ToString)
                statusStart.Text = "Licensing Error: " + CStr(status1)
            End If
            verify = "Error"

        Else

            verify = "Fine"
            Me.Label1.Text = "Analysis Status"

        End If
        If verify = "Fine" Then
            My.Settings.Count += 1
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Same check, applied to the feature ID in fid_str.
    ''' </summary>
    Sub license_str_check()
        Dim feature1 As Aladdin.HASP.HaspFeature
        Dim status1 As Aladdin.HASP.HaspStatus
        Dim license_str1 = "YOUR_SENTINEL_VENDOR_CODE"
        feature1 = Aladdin.HASP.HaspFeature.FromFeature(fid_str)
        status1 = New Aladdin.HASP.Hasp(feature1).Login(license_str1)
        If status1 <> Aladdin.HASP.HaspStatus.StatusOk Then
            Me.Label1.Text = "Licensing Error:"
            If status1 = Aladdin.HASP.HaspStatus.KeyNotFound Then
                txbStatus.AppendText("Sentinel protection key no longer available.")
                statusStart.Text = "Licensing Error: " + CStr(status1)
            Else
                txbStatus.AppendText(status1.ToString)
                statusStart.Text = "Licensing Error: " + CStr(status1)
            End If
            verify = "Error"

        Else

            verify = "Fine"
            Me.Label1.Text = "Analysis Status"

        End If
        If verify = "Fine" Then
            My.Settings.Count += 1
            My.Settings.Save()
        End If
    End Sub
    ''' <summary>
    ''' Same check, applied to the feature ID in fid_reportgen.
    ''' </summary>
    Sub license_report_gen_check()
        Dim feature1 As Aladdin.HASP.HaspFeature
        Dim status1 As Aladdin.HASP.HaspStatus
        Dim license_str1 = "YOUR_SENTINEL_VENDOR_CODE"
        feature1 = Aladdin.HASP.HaspFeature.FromFeature(fid_reportgen)
        status1 = New Aladdin.HASP.Hasp(feature1).Login(license_str1)
        If status1 <> Aladdin.HASP.HaspStatus.StatusOk Then
            Me.Label1.Text = "Licensing Error:"
            If status1 = Aladdin.HASP.HaspStatus.KeyNotFound Then
                txbStatus.AppendText("Sentinel protection key no longer available.")
                statusStart.Text = "Licensing Error: " + CStr(status1)
            Else
                txbStatus.AppendText(status1.ToString)
                statusStart.Text = "Licensing Error: " + CStr(status1)
            End If
            verify = "Error"

        Else

            verify = "Fine"
            Me.Label1.Text = "Analysis Status"

        End If
        If verify = "Fine" Then
            My.Settings.Count += 1
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Same check, applied to the feature ID in fid_tendon_data_gen; like the others, it raises
    ''' Count only when verify becomes "Fine".
    ''' </summary>
    Sub license_tendon_data_gen_check()
        Dim feature1 As Aladdin.HASP.HaspFeature
        Dim status1 As Aladdin.HASP.HaspStatus
        Dim license_str1 = "YOUR_SENTINEL_VENDOR_CODE"
        feature1 = Aladdin.HASP.HaspFeature.FromFeature(fid_tendon_data_gen)
        status1 = New Aladdin.HASP.Hasp(feature1).Login(license_str1)
        If status1 <> Aladdin.HASP.HaspStatus.StatusOk Then
            Me.Label1.Text = "Licensing Error:"
            If status1 = Aladdin.HASP.HaspStatus.KeyNotFound Then
                txbStatus.AppendText("Sentinel protection key no longer available.")
                statusStart.Text = "Licensing Error: " + CStr(status1)
            Else
                txbStatus.AppendText(status1.ToString)
                statusStart.Text = "Licensing Error: " + CStr(status1)
            End If
            verify = "Error"

        Else

            verify = "Fine"
            Me.Label1.Text = "Analysis Status"

        End If
        If verify = "Fine" Then
            My.Settings.Count += 1
            My.Settings.Save()
        End If
    End Sub
    ''' <summary>
    ''' Returns the exp_date value stored for feature fid, or 0.0 if it cannot be read; with no As
    ''' clause the Double is returned as Object.
    ''' </summary>
    Function license_time_left(ByVal fid As Integer)
        Dim feature As Aladdin.HASP.HaspFeature


        Dim license_str = "YOUR_SENTINEL_VENDOR_CODE"
        feature = Aladdin.HASP.HaspFeature.FromFeature(fid)
        Dim status As Aladdin.HASP.HaspStatus
        ' The status variable is overwritten by GetInfo below, so only the GetInfo result decides
        ' which branch runs.
        status = New Aladdin.HASP.Hasp(feature).Login(license_str)

        ' An empty haspscope puts no limit on which keys are queried; the format asks for each
        ' feature's id attribute and license element, plus the key's id and type.
        Dim scope1 = "<?xml version=""1.0"" encoding=""UTF-8"" ?><haspscope/>"
        Dim format1 = "<?xml version=""1.0"" encoding=""UTF-8"" ?><haspformat root=""hasp_info"">    <feature>        <attribute name=""id"" />        <element name=""license"" />        <hasp>          <attribute name=""id"" />          <attribute name=""type"" />        </hasp>    </feature></haspformat>"

        ' GetInfo fills this variable through its output argument with the XML it returns.
        Dim xmlinfo1 As String = Nothing
        status = Aladdin.HASP.Hasp.GetInfo(scope1, format1, license_str, xmlinfo1)
        ' This local verify hides the form field and moves from "" to "Found" to "Done" as the
        ' scan progresses.
        Dim verify As String = ""

        ' Stays 0.0 when GetInfo fails or no matching exp_date is reached.
        Dim exp_date As Double = 0.0

        If status <> Aladdin.HASP.HaspStatus.StatusOk Then

            ' After this message the function still returns, with 0.0 as its result.
            MsgBox("Error reading Sentinel protection key. Please contact your Vendor.", MsgBoxStyle.Critical, My.Settings.App_Name)

        Else
            ' extract all Sentinel protection key information
            Dim xmlRead As New StringReader(xmlinfo1)
            Dim xmlData As New XmlDocument()
            xmlData.Load(xmlRead)
            Dim xmlR As New XmlNodeReader(xmlData)

            While xmlR.Read()
                Select Case xmlR.NodeType
                    Case XmlNodeType.Element
                        ' xmlR(0) is the element's first attribute, which is id in the requested
                        ' format. For example, with fid 5 and features id="3" then id="5", only
                        ' the second feature sets "Found".
                        If xmlR.Name = "feature" AndAlso xmlR(0) = fid And verify <> "Found" Then
                            verify = "Found"
                        End If
                        If xmlR.Name = "exp_date" And verify = "Found" Then
                            exp_date = Convert.ToDouble(xmlR.ReadString())
                            verify = "Done"
                        End If

                End Select
            End While

        End If

        ' Because the loop keeps reading after "Done", the first exp_date found after the matching
        ' feature is the one returned.
        Return exp_date


    End Function

End Class
