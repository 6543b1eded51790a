Imports System.Reflection

''' <summary>
''' Closes every modal dialog (message boxes included) that the code under test shows, and keeps
''' its caption and text, so that no test blocks on a dialog.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Shown As New List(Of String)
    Private WithEvents Ticker As New Timer With {.Interval = 100, .Enabled = True}

    Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
            Dim text = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Shown.Add(dialog.Text & ": " & If(text Is Nothing, "", CStr(text.GetValue(dialog))))
            dialog.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub
End Class

''' <summary>
''' The program as it runs from its own Main: My.Application.Info describes StructAssist.exe, not
''' the test runner that is the entry assembly here.
''' </summary>
Public Module TheProgram
    Sub New()
        Dim info = GetType(Microsoft.VisualBasic.ApplicationServices.ApplicationBase).GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(f) f.FieldType Is GetType(Microsoft.VisualBasic.ApplicationServices.AssemblyInfo))
        info.SetValue(Struct_Assist.My.MyProject.Application, New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(GetType(Struct_Assist.Start).Assembly))
        Struct_Assist.My.MySettings.Default.Updatecheck = Today
        Struct_Assist.My.MySettings.Default("AppsJsonUrl") = UpdateUrl & "apps.json"
    End Sub

    ''' <summary>Start's default instance, the one every module reaches.</summary>
    Public ReadOnly Property Start As Struct_Assist.Start
        Get
            Return Struct_Assist.My.MyProject.Forms.Start
        End Get
    End Property

    ''' <summary>
    ''' The update server's address on a free port of 127.0.0.1, which AppsJsonUrl points at (as
    ''' ./start does) before Program_Controls first reads it. A test serves apps.json there with
    ''' UpdateServer.Serve.
    ''' </summary>
    Public ReadOnly UpdateUrl As String = FreeLoopbackUrl()

    Private Function FreeLoopbackUrl() As String
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Return "http://127.0.0.1:" & port & "/"
    End Function
End Module

''' <summary>
''' A fresh copy of a Samples template in a temporary folder, opened the way Start opens a workbook,
''' with Start's input and output sheets set, as startanalysis leaves them.
''' </summary>
Public Module Workbooks
    Public ReadOnly Root As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(Workbooks).Assembly.Location), ".."))

    Public Function CopyOfSample(name As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim target = Path.Combine(folder, name)
        File.Copy(Path.Combine(Root, "Samples", name), target)
        Return target
    End Function

    ''' <summary>Opens the file in Start's default instance, as click_select_with_analyze does.</summary>
    Public Function OpenInStart(file As String, Optional input As String = "INPUT") As Struct_Assist.Start
        Dim start = TheProgram.Start
        start.oXl = New Microsoft.Office.Interop.Excel.Application
        start.oWB = start.oXl.Workbooks.Open(file, , False)
        start.excelfile = file
        start.input_sheet = input
        start.output_sheet = "OUTPUT" & input.Substring(5)
        Return start
    End Function
End Module
