' Takes six start values p and six end values h, forms the differences h minus p, and passes them
' to FEFTriload or FEFTrimom, while the p values themselves go to FEFUDL or FEFUniMom. Each
' function keeps one result variable, and the second call overwrites the first.
Imports System.Math
Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form

    Public Function FEFvaryload(loadcase, p1, p2, p3, p4, p5, p6, h1, h2, h3, h4, h5, h6, element2, direction, L1, L2)
        Dim gout
        Dim dp1a As Double = h1 - p1
        Dim dp2a As Double = h2 - p2
        Dim dp3a As Double = h3 - p3
        Dim dp4a As Double = h4 - p4
        Dim dp5a As Double = h5 - p5
        Dim dp6a As Double = h6 - p6
        ' Stays 0 when neither call runs; for example, p1=2 and h1=5 give dp1a=3, so both calls
        ' run and FEFUDL's value is returned.
        Dim FEFTriloadval1 As Integer
        ' Only the first five differences are tested here, though dp6a is still passed along.
        If dp1a <> 0 Or dp2a <> 0 Or dp3a <> 0 Or dp4a <> 0 Or dp5a <> 0 Then
            FEFTriloadval1 = FEFTriload(loadcase, dp1a, dp2a, dp3a, dp4a, dp5a, dp6a, element2, direction, L1, L2)
        End If
        If p1 <> 0 Or p2 <> 0 Or p3 <> 0 Or p4 <> 0 Or p5 <> 0 Then
            FEFTriloadval1 = FEFUDL(loadcase, p1, p2, p3, p4, p5, p6, element2, direction, L1, L2)
        End If
        gout = FEFTriloadval1
        Return gout
    End Function
    Public Function FEFvarymom(loadcase, p1, p2, p3, p4, p5, p6, h1, h2, h3, h4, h5, h6, element2, direction, L1, L2)
        Dim gout
        Dim dp1a As Double = h1 - p1
        Dim dp2a As Double = h2 - p2
        Dim dp3a As Double = h3 - p3
        Dim dp4a As Double = h4 - p4
        Dim dp5a As Double = h5 - p5
        Dim dp6a As Double = h6 - p6
        Dim FEFTrimomval1 As Integer
        ' Unlike the load version, the sixth component also triggers this call.
        If dp1a <> 0 Or dp2a <> 0 Or dp3a <> 0 Or dp4a <> 0 Or dp5a <> 0 Or dp6a <> 0 Then
            FEFTrimomval1 = FEFTrimom(loadcase, dp1a, dp2a, dp3a, dp4a, dp5a, dp6a, element2, direction, L1, L2)
        End If
        If p1 <> 0 Or p2 <> 0 Or p3 <> 0 Or p4 <> 0 Or p5 <> 0 Or p6 <> 0 Then
            FEFTrimomval1 = FEFUniMom(loadcase, p1, p2, p3, p4, p5, p6, element2, direction, L1, L2)
        End If
        gout = FEFTrimomval1
        Return gout
    End Function

End Class
