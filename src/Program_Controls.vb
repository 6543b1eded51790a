' Checks an online JSON list of app definitions for an entry whose Name equals this program's
' configured name. It compares that entry's version with the running assembly version and, if the
' online one is newer and the user agrees, starts the manager executable elevated. UPDATE_Program
' runs the check with a message either way. update_Program_occasionally runs it silently, only
' when no check date is stored or the stored date is more than 10 days away. The stored date is
' refreshed whenever the online version is not newer.
Imports Newtonsoft.Json
Imports System.Net.Http

Public Class Program_Controls

    Private Shared Program_name As String = My.Settings.App_Name
    Private Shared ReadOnly AppsJsonUrl As String = My.Settings.AppsJsonUrl
    ''' <summary>
    ''' Fixed install path of the manager executable started when the user accepts an update.
    ''' </summary>
    Public Shared zalmeRo_Application_Manager As String = "C:\Program Files (x86)\zalmeRo\Application Manager\zalmeRo Application Manager.exe"
    ''' <summary>
    ''' Major.minor.build text, used only in the up-to-date message; the comparison itself uses the
    ''' full Version.
    ''' </summary>
    Public Shared current_version_string As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build

    Public Shared Sub UPDATE_Program()

        Check_for_Version_Online(False)

    End Sub
    Public Shared Sub update_Program_occasionally()
        Dim needs_update As Boolean = True

        ' An unset date means no check has been recorded yet, so today is stored and a silent
        ' check runs at once.
        If My.Settings.Updatecheck = Nothing Then
            My.Settings.Updatecheck = Today
            My.Settings.Save()
            Check_for_Version_Online(needs_update)
            Exit Sub
        End If
        Dim last_program_update_check = My.Settings.Updatecheck
        ' Math.Abs accepts a stored date on either side of today, and the check runs once the gap
        ' exceeds 10 days, for example at 11.
        Dim no_of_days As Long = DateDiff(DateInterval.Day, Today, last_program_update_check)
        If Math.Abs(no_of_days) > 10 Then
            Check_for_Version_Online(needs_update)

        End If

    End Sub
    Public Shared Sub Check_for_Version_Online(auto_check As Boolean)
        'This sub checks for update.
        'If available - notifies.
        Dim pname As String = Program_name
        Dim current_version As Version = My.Application.Info.Version
        Dim appDefinitions As List(Of AppDefinition) = Load_JSON_from_Net()

        For Each app As AppDefinition In appDefinitions
            If app.Name = pname Then
                Dim online_version As Version = Nothing
                If Version.TryParse(app.Version, online_version) Then
                    If online_version > current_version Then
                        Dim result As Microsoft.VisualBasic.MsgBoxResult

                        result = MsgBox("A New version " & app.Version & " of " &
                                        pname & " is available. " & vbCrLf &
                                        "Do you want to update your Program?",
                                        MsgBoxStyle.Information + vbYesNo, Title:=pname)

                        If result = MsgBoxResult.Yes Then
                            MsgBox("Kindly close all the windows/programs before updating via zalmeRo Application Manager.", MsgBoxStyle.Information, Title:=pname)

                            Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
                            Dim processToRun As Process = New Process()
                            startInfo.UseShellExecute = True
                            startInfo.FileName = zalmeRo_Application_Manager
                            startInfo.WindowStyle = ProcessWindowStyle.Normal
                            ' The "runas" verb with shell execute asks Windows for elevation, and
                            ' Process.Start returns without waiting for the manager.
                            startInfo.Verb = "runas"

                            'start the process without waiting on it
                            Process.Start(startInfo)

                        End If

                    Else
                        ' Automatic checks stay silent when nothing newer is found, but they still
                        ' refresh the stored check date.
                        If Not auto_check Then
                            MsgBox(pname & "'s" & " Current Version is: " & current_version_string & " and is up-to-date.",
                                    MsgBoxStyle.Information, Title:=pname)
                        End If
                        My.Settings.Updatecheck = Today
                        My.Settings.Save()
                    End If
                End If
            End If
        Next
    End Sub

    Public Shared Function Load_JSON_from_Net() As List(Of AppDefinition)
        ' Sets TLS 1.2 for the whole process before the request is made.
        Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
        Using client As New HttpClient()
            ' Blocks until the download finishes; network and HTTP errors are not caught here and
            ' reach the caller.
            Dim jsonString As String = client.GetStringAsync(AppsJsonUrl).GetAwaiter().GetResult()
            Dim appDefinitions As List(Of AppDefinition) = JsonConvert.DeserializeObject(Of List(Of AppDefinition))(jsonString)
            ' JSON null deserializes to Nothing, which is replaced by an empty list so the
            ' caller's loop simply runs zero times.
            If appDefinitions IsNot Nothing Then
                Return appDefinitions
            End If
            Return New List(Of AppDefinition)()
        End Using
    End Function

End Class
