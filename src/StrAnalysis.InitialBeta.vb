' Computes an initial rotation angle for each frame element and each link from its two end nodes'
' coordinates and adds it into beta(el) or betalink(el). Both routines use the same geometry. For
' a member whose ends differ in both y and z, the angle between two unit vectors perpendicular to
' the member is found from the chord length between them and Excel's Acos, reached through oXl,
' which must already be a live Excel application. Other members get Phi only when they run toward
' decreasing x. Results are added to stored values, so each call accumulates again.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop

Imports System.Math

Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Walks elements 1 to maxelementno, taking end node numbers from element(el,1) and
    ''' element(el,2) and coordinates from node(n,1..3) as x, y and z.
    ''' </summary>
    Public Sub evaluateinitialbeta()

        Dim homex As Double, homey As Double, homez As Double
        Dim xnode1 As Double, ynode1 As Double, znode1 As Double
        Dim xnode2 As Double, ynode2 As Double, znode2 As Double
        Dim x1 As Double, y1 As Double, z1 As Double
        Dim x2 As Double, y2 As Double, z2 As Double
        Dim baiz As Double, baiy As Double, baix As Double, Lx As Double, Mx As Double, Nx As Double
        Dim baizdash As Double, baiydash As Double, baixdash As Double
        Dim el As Integer, R1 As Double
        Dim xdash As Double, ydash As Double, zdash As Double, vx As Double, vy As Double, vz As Double, vz_temp As Double
        Dim xcapz As Double, ycapz As Double, zcapz As Double
        Dim xcapx As Double, ycapx As Double, zcapx As Double
        Dim xcapy As Double, ycapy As Double, zcapy As Double

        For el = 1 To maxelementno
            xnode1 = node(element(el, 1), 1)
            xnode2 = node(element(el, 2), 1)
            ynode1 = node(element(el, 1), 2)
            ynode2 = node(element(el, 2), 2)
            znode1 = node(element(el, 1), 3)
            znode2 = node(element(el, 2), 3)

            ' Here dy is nonzero, so baiz^2 is below 1 and R1, used as a divisor below, is never
            ' zero.
            If (((ynode1 <> ynode2) And (znode1 <> znode2))) Then

                baix = (xnode2 - xnode1) / ((((xnode2 - xnode1) ^ 2) + ((ynode2 - ynode1) ^ 2) + ((znode2 - znode1) ^ 2)) ^ 0.5)
                baiy = (ynode2 - ynode1) / ((((xnode2 - xnode1) ^ 2) + ((ynode2 - ynode1) ^ 2) + ((znode2 - znode1) ^ 2)) ^ 0.5)
                baiz = (znode2 - znode1) / ((((xnode2 - xnode1) ^ 2) + ((ynode2 - ynode1) ^ 2) + ((znode2 - znode1) ^ 2)) ^ 0.5)
                ' R1 is the length of the member's unit vector projected onto the x-y plane.
                R1 = (1 - (baiz ^ 2)) ^ 0.5

                ' This reference point is node 2 moved only in y. Relative to node 1, it differs
                ' from the member vector by (0, 100 - dy, 0).
                x1 = xnode2
                z1 = znode2
                y1 = ynode1 + 100

                x1 = x1 - xnode1
                y1 = y1 - ynode1
                z1 = z1 - znode1
                x2 = xnode2 - xnode1
                y2 = ynode2 - ynode1
                z2 = znode2 - znode1
                ' If dy is exactly 100, the reference point would lie on the member and the cross
                ' product would vanish, so y1 is pushed to 200.
                If y1 = y2 Then y1 = y1 + 100

                xnode1 = 0
                ynode1 = 0
                znode1 = 0


                ' The cross product of the member vector and the reference vector reduces to
                ' (-dz*d, 0, dx*d) with d = y1 - y2. Since dz is nonzero here, vz_temp is
                ' positive.
                Lx = y2 * z1 - y1 * z2
                Mx = -(x2 * z1 - x1 * z2)
                Nx = x2 * y1 - x1 * y2
                vz_temp = ((Lx ^ 2) + (Mx ^ 2) + (Nx ^ 2)) ^ 0.5
                xcapz = Lx / vz_temp
                ycapz = Mx / vz_temp
                zcapz = Nx / vz_temp

                ' This is a unit vector perpendicular to the member, lying in the member's
                ' vertical plane with z component R1.
                baixdash = (-baix * baiz) / R1
                baiydash = (-baiy * baiz) / R1
                baizdash = R1

                ' This is a horizontal unit vector perpendicular to the member's x-y projection.
                xcapy = (-baiy) / R1
                ycapy = baix / R1
                zcapy = 0

                ' For unit vectors, the squared chord vz equals 2 - 2cos(angle), so 1 - vz/2 is
                ' their cosine. Its sign selects how the angle is measured.
                vz = (((xcapz - xcapy) ^ 2) + ((ycapz - ycapy) ^ 2) + ((zcapz - zcapy) ^ 2))

                If (1 - (vz / 2) <= 0) Then
                    vz = (((xcapz - baixdash) ^ 2) + ((ycapz - baiydash) ^ 2) + ((zcapz - baizdash) ^ 2))
                    beta(el) = beta(el) + (oXl.WorksheetFunction.Acos(1 - (vz / 2)))
                Else
                    vz = (((xcapz - baixdash) ^ 2) + ((ycapz - baiydash) ^ 2) + ((zcapz - baizdash) ^ 2))
                    ' Example: node 1 at (0,0,0) and node 2 at (3,4,5) give zcap (-0.8575, 0,
                    ' 0.5145) and ycap (-0.8, 0.6, 0), with cosine 0.686, so this branch runs. The
                    ' cosine with (-0.4243, -0.5657, 0.7071) is 0.7276, its Acos is about 0.756,
                    ' and beta grows by 2*Phi - 0.756.
                    beta(el) = beta(el) + (Phi * 2) - (oXl.WorksheetFunction.Acos(1 - (vz / 2)))
                End If

            ElseIf xnode1 > xnode2 Then
                ' Reached when the ends share y or share z. xnode1 still holds node 1's x, because
                ' the zeroing happens only in the branch above.
                beta(el) = beta(el) + Phi
            End If

        Next el
    End Sub
    ''' <summary>
    ''' Applies the same procedure as evaluateinitialbeta to links 1 to nooflink, with ends from
    ''' linknode(el,1) and linknode(el,2), accumulating into betalink.
    ''' </summary>
    Public Sub initialbetaoflinks()

        Dim homex As Double, homey As Double, homez As Double
        Dim xnode1 As Double, ynode1 As Double, znode1 As Double
        Dim xnode2 As Double, ynode2 As Double, znode2 As Double
        Dim x1 As Double, y1 As Double, z1 As Double
        Dim x2 As Double, y2 As Double, z2 As Double
        Dim baiz As Double, baiy As Double, baix As Double, Lx As Double, Mx As Double, Nx As Double
        Dim baizdash As Double, baiydash As Double, baixdash As Double
        Dim el As Integer, R1 As Double
        Dim xdash As Double, ydash As Double, zdash As Double, vx As Double, vy As Double, vz As Double, vz_temp As Double
        Dim xcapz As Double, ycapz As Double, zcapz As Double
        Dim xcapx As Double, ycapx As Double, zcapx As Double
        Dim xcapy As Double, ycapy As Double, zcapy As Double

        For el = 1 To nooflink
            xnode1 = node(linknode(el, 1), 1)
            xnode2 = node(linknode(el, 2), 1)
            ynode1 = node(linknode(el, 1), 2)
            ynode2 = node(linknode(el, 2), 2)
            znode1 = node(linknode(el, 1), 3)
            znode2 = node(linknode(el, 2), 3)

            If (((ynode1 <> ynode2) And (znode1 <> znode2))) Then

                baix = (xnode2 - xnode1) / ((((xnode2 - xnode1) ^ 2) + ((ynode2 - ynode1) ^ 2) + ((znode2 - znode1) ^ 2)) ^ 0.5)
                baiy = (ynode2 - ynode1) / ((((xnode2 - xnode1) ^ 2) + ((ynode2 - ynode1) ^ 2) + ((znode2 - znode1) ^ 2)) ^ 0.5)
                baiz = (znode2 - znode1) / ((((xnode2 - xnode1) ^ 2) + ((ynode2 - ynode1) ^ 2) + ((znode2 - znode1) ^ 2)) ^ 0.5)
                R1 = (1 - (baiz ^ 2)) ^ 0.5

                x1 = xnode2
                z1 = znode2
                y1 = ynode1 + 100

                x1 = x1 - xnode1
                y1 = y1 - ynode1
                z1 = z1 - znode1
                x2 = xnode2 - xnode1
                y2 = ynode2 - ynode1
                z2 = znode2 - znode1
                ' This keeps the reference point off the link's line, as for elements.
                If y1 = y2 Then y1 = y1 + 100

                xnode1 = 0
                ynode1 = 0
                znode1 = 0


                Lx = y2 * z1 - y1 * z2
                Mx = -(x2 * z1 - x1 * z2)
                Nx = x2 * y1 - x1 * y2
                vz_temp = ((Lx ^ 2) + (Mx ^ 2) + (Nx ^ 2)) ^ 0.5
                xcapz = Lx / vz_temp
                ycapz = Mx / vz_temp
                zcapz = Nx / vz_temp

                baixdash = (-baix * baiz) / R1
                baiydash = (-baiy * baiz) / R1
                baizdash = R1

                xcapy = (-baiy) / R1
                ycapy = baix / R1
                zcapy = 0

                vz = (((xcapz - xcapy) ^ 2) + ((ycapz - ycapy) ^ 2) + ((zcapz - zcapy) ^ 2))

                If (1 - (vz / 2) <= 0) Then
                    vz = (((xcapz - baixdash) ^ 2) + ((ycapz - baiydash) ^ 2) + ((zcapz - baizdash) ^ 2))
                    betalink(el) = betalink(el) + (oXl.WorksheetFunction.Acos(1 - (vz / 2)))
                Else
                    vz = (((xcapz - baixdash) ^ 2) + ((ycapz - baiydash) ^ 2) + ((zcapz - baizdash) ^ 2))
                    ' This is the acute-cosine case; as for elements, the result is measured as
                    ' 2*Phi minus the Acos.
                    betalink(el) = betalink(el) + (Phi * 2) - (oXl.WorksheetFunction.Acos(1 - (vz / 2)))
                End If

            ElseIf xnode1 > xnode2 Then
                betalink(el) = betalink(el) + Phi
            End If

        Next el
    End Sub

End Class
