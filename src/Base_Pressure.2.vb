Partial Public Class Base_Pressure
    Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs)
    End Sub
    Sub Sectionshow()
    End Sub
    Sub Base_pressure_checkforcaseno_display()
    End Sub
End Class
