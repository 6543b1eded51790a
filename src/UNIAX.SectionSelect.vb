' Copies the outline and reinforcement points of case casenotoshow from the per-case varying
' arrays into coord and reinfcoord, only for the two varying section types.
Imports System.Math

Partial Public Class UNIAX
    Inherits System.Windows.Forms.Form



    Sub section_select()

        If (sectiontype = "Varying DXF" Or sectiontype = "Varying Custom") Then
            Dim i As Integer

            ' Entry (case, 0, 0) holds each case's point count, so rows 1 to that count are
            ' copied; a count of zero copies nothing.
            For i = 1 To varying_coord(casenotoshow, 0, 0)
                coord(i, 0) = varying_coord(casenotoshow, i, 0)
                coord(i, 1) = varying_coord(casenotoshow, i, 1)
                coord(i, 2) = varying_coord(casenotoshow, i, 2)
            Next

            ' The count goes back into coord(0, 0) after the points, rounded by CInt.
            coord(0, 0) = CInt(varying_coord(casenotoshow, 0, 0))

            For j As Integer = 1 To varying_reinfcoord(casenotoshow, 0, 0)
                reinfcoord(j, 1) = varying_reinfcoord(casenotoshow, j, 1)
                reinfcoord(j, 2) = varying_reinfcoord(casenotoshow, j, 2)
                reinfcoord(j, 3) = varying_reinfcoord(casenotoshow, j, 3)
            Next
            reinfcoord(0, 0) = varying_reinfcoord(casenotoshow, 0, 0)
        End If
    End Sub

End Class
