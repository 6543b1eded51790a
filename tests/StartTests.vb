Public Class StartTests

    <Fact>
    Public Sub Program_start_shows_version_5_3()
        Using New Dialogs()
            Dim start = TheProgram.Start
            start.Show()
            Assert.Equal("Version 5.3.0", start.lblVersion.Text)
            start.Close()
        End Using
    End Sub

End Class
