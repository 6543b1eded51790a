' Reads link definitions from an Excel range named SDPLink and builds, for each link, a
' direction-cosine rotation, a local 12×12 stiffness matrix and its global form klink. It also
' holds two routines that rotate per-element fixed-end force vectors between global and local
' axes. inputlinkdata fills class-level arrays that the rest of the class reads: linkid, linknode,
' betalink, linktype, tlinkinv, tlinkfinal, klinkinitial and klink. It relies on node coordinates
' and the exnode map being filled first, and it calls redimlink and initialbetaoflinks at fixed
' points. The two transform routines share FEFElem and FEFglobal, and they store each 12×12
' block-diagonal rotation as four stacked 3×3 blocks in a 12×3 array.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Microsoft.Office.Interop
Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads rows below the SDPLink cell until the first-node column reads 0 and numbers the kept
    ''' rows 1..nooflink. Then, for each link with a nonzero mapped first node, it computes the
    ''' rotation and the global stiffness klink = T·K·Tᵀ, where K is the local stiffness and T
    ''' repeats the 3×3 direction-cosine block four times down the diagonal.
    ''' </summary>
    Sub inputlinkdata()
        Dim p As Integer, m As Integer
        Dim ak As Double, q As Double, L1 As Double, L2 As Double
        ' Scratch buffers hold at most 10000 links (index 0 unused) while nooflink is still
        ' unknown; the per-link arrays are sized to nooflink afterwards.
        Dim vector(10000, 2) As Integer, linkt(10000, 6) As Double, rigid(10000) As String, alph(10000) As Double
        Dim Pii, cosbeta As Double, sinbeta As Double, ydiff As Double
        Dim stemp() As Double, a(,) As Double, k As Integer, h As Double
        Dim cc1 As Double, tdash1(,) As Double
        Dim torsionsq() As Double, cosalph As Double, sinalph As Double, m1 As Double
        Dim elast() As Double, shear() As Double, izz() As Double, iyy() As Double, area() As Double
        Dim b As Integer, d As Integer, i As Integer, j As Integer

        ' The named range marks a header cell and data rows start one row below it. The link
        ' number is in its column, the two node numbers are one and two columns to the right, and
        ' a marker is one column to the left.
        b = oXl.Sheets(Sheet1).Range("SDPLink").Row
        d = oXl.Sheets(Sheet1).Range("SDPLink").Column

        ' ak is given to area, both inertias and torsion, so every prismatic link gets very large
        ' stiffness terms.
        ak = 100000000
        m = 1
        nooflink = 0

        ' Under Option Strict Off an empty cell converts to 0, so the loop ends at the first row
        ' with no first node.
        p = oXl.Sheets(Sheet1).Cells((b + m), (d + 1)).Value
        Do While p <> 0
            ' Rows marked "#" are skipped but still advance m, so they do not end the list. For
            ' example, rows 5, #7 and 9 give links 1 and 2.
            If oXl.Sheets(Sheet1).Cells(b + m, d - 1).Value <> "#" Then
                nooflink = nooflink + 1
                vector(nooflink, 0) = oXl.Sheets(Sheet1).Cells((b + m), d).Value
                ' linkid maps the link number typed on the sheet to its sequential index, so a
                ' repeated sheet number keeps only the later index.
                linkid(vector(nooflink, 0)) = nooflink

                ' Node numbers from the sheet pass through exnode before storage, so linknode
                ' holds what exnode returns, not the typed numbers.
                vector(nooflink, 1) = exnode(p)

                ' The second node comes from two columns to the right of the link number and goes
                ' through the same map.
                vector(nooflink, 2) = exnode(oXl.Sheets(Sheet1).Cells((b + m), (d + 2)).Value)

                rigid(nooflink) = "Rigid"
                If (rigid(nooflink) = "Elastic") Then

                    For i = 1 To 6
                        linkt(nooflink, i) = oXl.Sheets(Sheet1).Cells((b + m), d + 3 + i).Value
                    Next i
                    alph(nooflink) = (oXl.Sheets(Sheet1).Cells(b + m, d + 3 + 1 + 6).Value * Phi) / 180
                End If
            End If
            m = m + 1
            p = oXl.Sheets(Sheet1).Cells((b + m), (d + 1)).Value
        Loop

        If (nooflink <> 0) Then
            ' These ReDims come after counting, so every per-link array has exactly nooflink+1
            ' rows; ReDim without Preserve zero-fills them.
            ReDim elast(nooflink), shear(nooflink), izz(nooflink), iyy(nooflink), torsionsq(nooflink), stemp(nooflink)
            ReDim tdash1(nooflink, 9), tlinkfinal(nooflink, 12, 3), tlinkinv(nooflink, 12, 3), klinkinitial(nooflink, 12, 12)
            ReDim area(nooflink), a(nooflink, 8), linktype(nooflink)

            ' Called once nooflink is final and before linknode, betalink and klink are written
            ' below.
            Call redimlink()

            For m = 1 To nooflink
                linknode(m, 0) = vector(m, 0)
                linknode(m, 1) = vector(m, 1)
                linknode(m, 2) = vector(m, 2)
                betalink(m) = alph(m)
                linktype(m) = rigid(m)
            Next m

            ' Runs after betalink is copied and before the loop reads it, so whatever it leaves in
            ' betalink is the roll angle used for the rotation.
            Call initialbetaoflinks()

            'Work on Link code
            For m = 1 To nooflink
                ' Links whose first node maps to 0 get no rotation or stiffness; their rows keep
                ' the zeros left by ReDim.
                If linknode(m, 1) <> 0 Then
                    L1 = node(linknode(m, 1), 1)
                    L2 = node(linknode(m, 2), 1)
                    q = node(linknode(m, 1), 2)
                    Pii = node(linknode(m, 2), 2)
                    cc1 = node(linknode(m, 1), 3)
                    h = node(linknode(m, 2), 3)
                    cosalph = Cos(betalink(m))
                    sinalph = Sin(betalink(m))
                    ' cosbeta, sinbeta and ydiff are the direction cosines of the link axis. Each
                    ' is a coordinate difference (columns 1, 2 and 3 of node, second node minus
                    ' first) divided by the link length. Coincident nodes give 0/0 in Double
                    ' arithmetic, so all three become NaN.
                    cosbeta = (L2 - L1) / Math.Pow(Math.Pow((L2 - L1), 2) + Math.Pow((Pii - q), 2) + Math.Pow((h - cc1), 2), 0.5)
                    sinbeta = (Pii - q) / Math.Pow(Math.Pow((L2 - L1), 2) + Math.Pow((Pii - q), 2) + Math.Pow((h - cc1), 2), 0.5)
                    ydiff = (h - cc1) / Math.Pow(Math.Pow((L2 - L1), 2) + Math.Pow((Pii - q), 2) + Math.Pow((h - cc1), 2), 0.5)
                    ' m1 is the length of the unit axis projected onto the plane of coordinates 1
                    ' and 2. It is 0 when the link runs along coordinate 3, where the general
                    ' formulas below would divide by zero.
                    m1 = Math.Pow(1 - Math.Pow(ydiff, 2), 0.5)
                    ' When |ydiff| is 1 the other two cosines are 0, so this branch catches a link
                    ' along coordinate 3. Example: nodes (0,0,0) and (0,0,5) give ydiff=1 and
                    ' m1=0, and the rows become [0, -sinα, -cosα], [0, cosα, -sinα] and [1, 0, 0].
                    If ((sinbeta = 0 Or ydiff = 0) And Math.Abs(ydiff) = 1) Then
                        tdash1(m, 1) = 0
                        tdash1(m, 2) = -ydiff * sinalph
                        tdash1(m, 3) = -ydiff * cosalph
                        tdash1(m, 4) = 0
                        tdash1(m, 5) = cosalph
                        tdash1(m, 6) = -sinalph
                        tdash1(m, 7) = ydiff
                        tdash1(m, 8) = 0
                        tdash1(m, 9) = 0
                    Else

                        ' In the general case the 3×3 rows are stored in tdash1 positions 1–3, 4–6
                        ' and 7–9. Example: nodes (0,0,0) and (3,4,0) with roll 0 give length 5,
                        ' cosbeta=0.6, sinbeta=0.8, ydiff=0 and m1=1. The rows are then [0.6,
                        ' -0.8, 0], [0.8, 0.6, 0] and [0, 0, 1].
                        tdash1(m, 1) = cosbeta
                        tdash1(m, 2) = (-(sinbeta * cosalph + cosbeta * ydiff * sinalph)) / m1
                        tdash1(m, 3) = ((sinbeta * sinalph - cosbeta * ydiff * cosalph)) / m1
                        tdash1(m, 4) = sinbeta
                        tdash1(m, 5) = ((cosbeta * cosalph - sinbeta * ydiff * sinalph)) / m1
                        tdash1(m, 6) = (-(cosbeta * sinalph + sinbeta * ydiff * cosalph)) / m1
                        tdash1(m, 7) = ydiff
                        tdash1(m, 8) = m1 * sinalph
                        tdash1(m, 9) = m1 * cosalph
                    End If

                    ' The material values are fixed, not read from the sheet. The shear value is
                    ' elast/2.4, which is 1.25e7 here.
                    elast(m) = 30000000.0#
                    area(m) = ak
                    izz(m) = ak
                    torsionsq(m) = ak
                    iyy(m) = ak
                    shear(m) = elast(m) / 2.4


                    ' stemp is the link length, the same root-sum-square used as the denominator
                    ' above; every stiffness term below divides by it or one of its powers.
                    stemp(m) = Math.Pow((Math.Pow((L2 - L1), 2) + Math.Pow((Pii - q), 2) + Math.Pow((h - cc1), 2)), 0.5)
                    If (rigid(m) = "Elastic") Then

                        a(m, 1) = linkt(m, 1)
                        a(m, 2) = linkt(m, 3)
                        a(m, 3) = linkt(m, 2)
                        a(m, 4) = 0
                        a(m, 5) = 0
                        a(m, 6) = 0
                        a(m, 7) = linkt(m, 3) * 0
                        a(m, 8) = -linkt(m, 2) * 0
                        'Klink is stiffness matrix of link initial and it is in local coordinate
                        klinkinitial(m, 1, 1) = linkt(m, 1)
                        klinkinitial(m, 1, 7) = -linkt(m, 1)
                        klinkinitial(m, 7, 7) = linkt(m, 1)
                        klinkinitial(m, 7, 1) = -linkt(m, 1)

                        klinkinitial(m, 3, 3) = linkt(m, 2)
                        klinkinitial(m, 5, 3) = -linkt(m, 2) * 0
                        klinkinitial(m, 3, 9) = -linkt(m, 2)
                        klinkinitial(m, 5, 9) = linkt(m, 2) * 0
                        klinkinitial(m, 9, 3) = -linkt(m, 2)
                        klinkinitial(m, 11, 3) = -linkt(m, 2) * 0
                        klinkinitial(m, 9, 9) = linkt(m, 2)
                        klinkinitial(m, 11, 9) = linkt(m, 2) * 0

                        klinkinitial(m, 2, 2) = linkt(m, 3)
                        klinkinitial(m, 6, 2) = linkt(m, 3) * 0
                        klinkinitial(m, 2, 8) = -linkt(m, 3)
                        klinkinitial(m, 6, 8) = -linkt(m, 3) * 0
                        klinkinitial(m, 8, 2) = -linkt(m, 3)
                        klinkinitial(m, 12, 2) = linkt(m, 3) * 0
                        klinkinitial(m, 8, 8) = linkt(m, 3)
                        klinkinitial(m, 12, 8) = -linkt(m, 3) * 0

                        klinkinitial(m, 4, 4) = linkt(m, 4)
                        klinkinitial(m, 4, 10) = -linkt(m, 4)
                        klinkinitial(m, 10, 4) = -linkt(m, 4)
                        klinkinitial(m, 10, 10) = linkt(m, 4)

                        klinkinitial(m, 5, 5) = linkt(m, 5)
                        klinkinitial(m, 5, 11) = linkt(m, 5)
                        klinkinitial(m, 11, 5) = linkt(m, 5)
                        klinkinitial(m, 11, 11) = linkt(m, 5)

                        klinkinitial(m, 6, 6) = linkt(m, 6)
                        klinkinitial(m, 6, 12) = linkt(m, 6)
                        klinkinitial(m, 12, 6) = linkt(m, 6)
                        klinkinitial(m, 12, 12) = linkt(m, 6)

                    Else
                        'Prismatic link

                        a(m, 1) = (elast(m) * area(m)) / stemp(m)
                        ' The a(1..8) terms follow the well-known Euler–Bernoulli frame element:
                        ' EA/L, 12EI/L³, GJ/L, 4EI/L and 6EI/L². Example: L=5 gives
                        ' a(1)=3e7·1e8/5=6e14 and a(2)=12·3e7·1e8/125=2.88e14.
                        a(m, 2) = (12 * elast(m) * izz(m)) / Math.Pow(stemp(m), 3)
                        a(m, 3) = (12 * elast(m) * iyy(m)) / Math.Pow(stemp(m), 3)

                        a(m, 4) = (shear(m) * torsionsq(m)) / stemp(m)
                        a(m, 5) = (4 * elast(m) * iyy(m)) / stemp(m)
                        a(m, 6) = (4 * elast(m) * izz(m)) / stemp(m)
                        a(m, 7) = (6 * elast(m) * izz(m)) / Math.Pow(stemp(m), 2)
                        ' a(8) carries the negative sign for bending in the other plane, so the
                        ' entries that use it get that plane's sign pattern without extra minus
                        ' signs.
                        a(m, 8) = (-6 * elast(m) * iyy(m)) / Math.Pow(stemp(m), 2)

                        'Klink is stiffness matrix of link initial and it is in local coordinate
                        klinkinitial(m, 1, 1) = a(m, 1)
                        ' Local DOFs 1–6 belong to the first node and 7–12 to the second, in the
                        ' order axial, two transverse, torsion, then two rotations. Each entry is
                        ' mirrored across the diagonal, so the matrix stays symmetric.
                        klinkinitial(m, 1, 7) = -a(m, 1)

                        klinkinitial(m, 2, 2) = a(m, 2)
                        klinkinitial(m, 2, 6) = a(m, 7)
                        klinkinitial(m, 2, 8) = -a(m, 2)
                        klinkinitial(m, 2, 12) = a(m, 7)

                        klinkinitial(m, 3, 3) = a(m, 3)
                        klinkinitial(m, 3, 5) = a(m, 8)
                        klinkinitial(m, 3, 9) = -a(m, 3)
                        klinkinitial(m, 3, 11) = a(m, 8)

                        klinkinitial(m, 4, 4) = a(m, 4)
                        klinkinitial(m, 4, 10) = -a(m, 4)

                        klinkinitial(m, 5, 3) = a(m, 8)
                        klinkinitial(m, 5, 5) = a(m, 5)
                        klinkinitial(m, 5, 9) = -a(m, 8)
                        ' The coupling between the two end rotations is half the near-end term,
                        ' giving 2EI/L as in the standard element.
                        klinkinitial(m, 5, 11) = a(m, 5) / 2

                        klinkinitial(m, 6, 2) = a(m, 7)
                        klinkinitial(m, 6, 6) = a(m, 6)
                        klinkinitial(m, 6, 8) = -a(m, 7)
                        klinkinitial(m, 6, 12) = a(m, 6) / 2

                        klinkinitial(m, 7, 7) = a(m, 1)
                        klinkinitial(m, 7, 1) = -a(m, 1)
                        klinkinitial(m, 8, 2) = -a(m, 2)
                        klinkinitial(m, 8, 6) = -a(m, 7)
                        klinkinitial(m, 8, 8) = a(m, 2)
                        klinkinitial(m, 8, 12) = -a(m, 7)

                        klinkinitial(m, 9, 3) = -a(m, 3)
                        klinkinitial(m, 9, 5) = -a(m, 8)
                        klinkinitial(m, 9, 9) = a(m, 3)
                        klinkinitial(m, 9, 11) = -a(m, 8)

                        klinkinitial(m, 10, 4) = -a(m, 4)
                        klinkinitial(m, 10, 10) = a(m, 4)

                        klinkinitial(m, 11, 3) = a(m, 8)
                        klinkinitial(m, 11, 5) = a(m, 5) / 2
                        klinkinitial(m, 11, 9) = -a(m, 8)
                        klinkinitial(m, 11, 11) = a(m, 5)

                        klinkinitial(m, 12, 2) = a(m, 7)
                        klinkinitial(m, 12, 6) = a(m, 6) / 2
                        klinkinitial(m, 12, 8) = -a(m, 7)
                        klinkinitial(m, 12, 12) = a(m, 6)

                    End If

                    ' tlinkinv holds the 12×12 block-diagonal rotation as four copies of one 3×3
                    ' block, stacked in rows 1–3, 4–6, 7–9 and 10–12 and using columns 1–3. Entry
                    ' (r,c) of each block is tdash1(3(r−1)+c), so tdash1 is read row by row.
                    i = 0
                    j = 0
                    tlinkinv(m, j + 1, i + 1) = tdash1(m, 1)
                    tlinkinv(m, j + 2, i + 1) = tdash1(m, 4)
                    tlinkinv(m, j + 3, i + 1) = tdash1(m, 7)

                    tlinkinv(m, j + 1, i + 2) = tdash1(m, 2)
                    tlinkinv(m, j + 2, i + 2) = tdash1(m, 5)
                    tlinkinv(m, j + 3, i + 2) = tdash1(m, 8)

                    tlinkinv(m, j + 1, i + 3) = tdash1(m, 3)
                    tlinkinv(m, j + 2, i + 3) = tdash1(m, 6)
                    tlinkinv(m, j + 3, i + 3) = tdash1(m, 9)
                    j = 3
                    tlinkinv(m, j + 1, i + 1) = tdash1(m, 1)
                    tlinkinv(m, j + 2, i + 1) = tdash1(m, 4)
                    tlinkinv(m, j + 3, i + 1) = tdash1(m, 7)

                    tlinkinv(m, j + 1, i + 2) = tdash1(m, 2)
                    tlinkinv(m, j + 2, i + 2) = tdash1(m, 5)
                    tlinkinv(m, j + 3, i + 2) = tdash1(m, 8)

                    tlinkinv(m, j + 1, i + 3) = tdash1(m, 3)
                    tlinkinv(m, j + 2, i + 3) = tdash1(m, 6)
                    tlinkinv(m, j + 3, i + 3) = tdash1(m, 9)
                    j = 6
                    tlinkinv(m, j + 1, i + 1) = tdash1(m, 1)
                    tlinkinv(m, j + 2, i + 1) = tdash1(m, 4)
                    tlinkinv(m, j + 3, i + 1) = tdash1(m, 7)

                    tlinkinv(m, j + 1, i + 2) = tdash1(m, 2)
                    tlinkinv(m, j + 2, i + 2) = tdash1(m, 5)
                    tlinkinv(m, j + 3, i + 2) = tdash1(m, 8)

                    tlinkinv(m, j + 1, i + 3) = tdash1(m, 3)
                    tlinkinv(m, j + 2, i + 3) = tdash1(m, 6)
                    tlinkinv(m, j + 3, i + 3) = tdash1(m, 9)
                    j = 9
                    tlinkinv(m, j + 1, i + 1) = tdash1(m, 1)
                    tlinkinv(m, j + 2, i + 1) = tdash1(m, 4)
                    tlinkinv(m, j + 3, i + 1) = tdash1(m, 7)

                    tlinkinv(m, j + 1, i + 2) = tdash1(m, 2)
                    tlinkinv(m, j + 2, i + 2) = tdash1(m, 5)
                    tlinkinv(m, j + 3, i + 2) = tdash1(m, 8)

                    tlinkinv(m, j + 1, i + 3) = tdash1(m, 3)
                    tlinkinv(m, j + 2, i + 3) = tdash1(m, 6)
                    tlinkinv(m, j + 3, i + 3) = tdash1(m, 9)

                    ' tlinkfinal stores the transpose: entry (r,c) of each block is
                    ' tdash1(3(c−1)+r). With the (3,4,0) example its first row is [0.6, 0.8, 0].
                    i = 0
                    j = 0
                    tlinkfinal(m, j + 1, i + 1) = tdash1(m, 1)
                    tlinkfinal(m, j + 2, i + 1) = tdash1(m, 2)
                    tlinkfinal(m, j + 3, i + 1) = tdash1(m, 3)

                    tlinkfinal(m, j + 1, i + 2) = tdash1(m, 4)
                    tlinkfinal(m, j + 2, i + 2) = tdash1(m, 5)
                    tlinkfinal(m, j + 3, i + 2) = tdash1(m, 6)

                    tlinkfinal(m, j + 1, i + 3) = tdash1(m, 7)
                    tlinkfinal(m, j + 2, i + 3) = tdash1(m, 8)
                    tlinkfinal(m, j + 3, i + 3) = tdash1(m, 9)
                    j = 3
                    tlinkfinal(m, j + 1, i + 1) = tdash1(m, 1)
                    tlinkfinal(m, j + 2, i + 1) = tdash1(m, 2)
                    tlinkfinal(m, j + 3, i + 1) = tdash1(m, 3)

                    tlinkfinal(m, j + 1, i + 2) = tdash1(m, 4)
                    tlinkfinal(m, j + 2, i + 2) = tdash1(m, 5)
                    tlinkfinal(m, j + 3, i + 2) = tdash1(m, 6)

                    tlinkfinal(m, j + 1, i + 3) = tdash1(m, 7)
                    tlinkfinal(m, j + 2, i + 3) = tdash1(m, 8)
                    tlinkfinal(m, j + 3, i + 3) = tdash1(m, 9)
                    j = 6
                    tlinkfinal(m, j + 1, i + 1) = tdash1(m, 1)
                    tlinkfinal(m, j + 2, i + 1) = tdash1(m, 2)
                    tlinkfinal(m, j + 3, i + 1) = tdash1(m, 3)

                    tlinkfinal(m, j + 1, i + 2) = tdash1(m, 4)
                    tlinkfinal(m, j + 2, i + 2) = tdash1(m, 5)
                    tlinkfinal(m, j + 3, i + 2) = tdash1(m, 6)

                    tlinkfinal(m, j + 1, i + 3) = tdash1(m, 7)
                    tlinkfinal(m, j + 2, i + 3) = tdash1(m, 8)
                    tlinkfinal(m, j + 3, i + 3) = tdash1(m, 9)
                    j = 9
                    tlinkfinal(m, j + 1, i + 1) = tdash1(m, 1)
                    tlinkfinal(m, j + 2, i + 1) = tdash1(m, 2)
                    tlinkfinal(m, j + 3, i + 1) = tdash1(m, 3)

                    tlinkfinal(m, j + 1, i + 2) = tdash1(m, 4)
                    tlinkfinal(m, j + 2, i + 2) = tdash1(m, 5)
                    tlinkfinal(m, j + 3, i + 2) = tdash1(m, 6)

                    tlinkfinal(m, j + 1, i + 3) = tdash1(m, 7)
                    tlinkfinal(m, j + 2, i + 3) = tdash1(m, 8)
                    tlinkfinal(m, j + 3, i + 3) = tdash1(m, 9)

                    'Stiffness matrix calculation

                    'Step 1

                    Dim al(12, 12) As Double
                    'This is K link transformed in global coordinates

                    For i = 1 To 12
                        ' This computes al = T·K. Row j only meets columns k of the same three-row
                        ' block because the off-diagonal blocks of T are zero, and k−3, k−6, k−9
                        ' map k back to the stored columns 1–3. al is re-created as zeros each
                        ' time its Dim runs inside the loop.
                        For j = 1 To 3
                            For k = 1 To 3
                                al(j, i) = al(j, i) + tlinkinv(m, j, k) * klinkinitial(m, k, i)
                            Next k
                        Next j

                        For j = 4 To 6
                            For k = 4 To 6
                                al(j, i) = al(j, i) + tlinkinv(m, j, k - 3) * klinkinitial(m, k, i)
                            Next k
                        Next j

                        For j = 7 To 9
                            For k = 7 To 9
                                al(j, i) = al(j, i) + tlinkinv(m, j, k - 6) * klinkinitial(m, k, i)
                            Next k
                        Next j

                        For j = 10 To 12
                            For k = 10 To 12
                                al(j, i) = al(j, i) + tlinkinv(m, j, k - 9) * klinkinitial(m, k, i)
                            Next k
                        Next j
                    Next i

                    ' This computes klink = al·Tᵀ, using tlinkfinal the same way. It adds into
                    ' klink, so link m's entries must be zero before this loop for the result to
                    ' be the product alone.
                    For j = 1 To 12
                        For i = 1 To 3
                            For k = 1 To 3
                                klink(m, j, i) = klink(m, j, i) + al(j, k) * tlinkfinal(m, k, i)
                            Next k
                        Next i

                        For i = 4 To 6
                            For k = 4 To 6
                                klink(m, j, i) = klink(m, j, i) + al(j, k) * tlinkfinal(m, k, i - 3)
                            Next k
                        Next i

                        For i = 7 To 9
                            For k = 7 To 9
                                klink(m, j, i) = klink(m, j, i) + al(j, k) * tlinkfinal(m, k, i - 6)
                            Next k
                        Next i

                        For i = 10 To 12
                            For k = 10 To 12
                                klink(m, j, i) = klink(m, j, i) + al(j, k) * tlinkfinal(m, k, i - 9)
                            Next k
                        Next i
                    Next j
                End If
            Next m


        End If

    End Sub
    ''' <summary>
    ''' Rotates every element's 12-entry fixed-end force vector from global to local axes, for each
    ''' load case, block by block. FEFElem(i) gathers tfinalinv(k,i)·FEFglobal(k) over the three k
    ''' of the same block, so the transpose of each stored 3×3 block is applied.
    ''' </summary>
    Sub transformGlobaltoLocal()
        ReDim FEFElem(maxelementno, 2, maximumloadcasenos)
        ' ReDim without Preserve zero-fills FEFElem, and the sums below rely on that. The loops
        ' run to Maxloadcase, which must not exceed maximumloadcasenos.
        ReDim FEFElem(maxelementno, 12, maximumloadcasenos)
        Dim modeltot As Integer, m As Integer, i As Integer, k As Integer
        For m = 1 To Maxloadcase
            For modeltot = 1 To maxelementno
                For i = 1 To 3
                    For k = 1 To 3
                        FEFElem(modeltot, i, m) = FEFElem(modeltot, i, m) + tfinalinv(modeltot, k, i) * FEFglobal(modeltot, k, m)
                    Next k
                Next i

                'Theta X -----force is same>>>>>>VERIFIED
                For i = 4 To 6
                    For k = 4 To 6
                        ' k stays the row within 4–6 while i−3 picks the stored column 1–3; the
                        ' later blocks use i−6 and i−9 the same way.
                        FEFElem(modeltot, i, m) = FEFElem(modeltot, i, m) + tfinalinv(modeltot, k, i - 3) * FEFglobal(modeltot, k, m)
                    Next k
                Next i

                'X -----force is same>>>>>>VERIFIED
                For i = 7 To 9
                    For k = 7 To 9
                        FEFElem(modeltot, i, m) = FEFElem(modeltot, i, m) + tfinalinv(modeltot, k, i - 6) * FEFglobal(modeltot, k, m)
                    Next k
                Next i

                'Theta X -----force is same>>>>>>VERIFIED
                For i = 10 To 12
                    For k = 10 To 12
                        FEFElem(modeltot, i, m) = FEFElem(modeltot, i, m) + tfinalinv(modeltot, k, i - 9) * FEFglobal(modeltot, k, m)
                    Next k
                Next i

            Next modeltot
        Next m

    End Sub
    ''' <summary>
    ''' Works in the opposite direction: FEFglobal(k) gathers tfinal(i,k)·FEFElem(i) within each
    ''' three-entry block, applying the transpose of each stored block of tfinal.
    ''' </summary>
    Sub transformLocaltoGlobal()
        Dim modeltot As Integer, m As Integer, i As Integer, k As Integer
        For m = 1 To Maxloadcase
            For modeltot = 1 To maxelementno
                For i = 1 To 3
                    For k = 1 To 3
                        ' Nothing clears FEFglobal here, so the rotated local forces are added
                        ' onto whatever it already holds for each element and load case.
                        FEFglobal(modeltot, k, m) = FEFglobal(modeltot, k, m) + tfinal(modeltot, i, k) * FEFElem(modeltot, i, m)
                    Next k
                Next i

                'Theta X -----force is same>>>>>>VERIFIED
                For i = 4 To 6
                    For k = 4 To 6
                        ' i stays the row within 4–6 and k−3 selects the stored column; the blocks
                        ' below use k−6 and k−9 for rows 7–9 and 10–12.
                        FEFglobal(modeltot, k, m) = FEFglobal(modeltot, k, m) + tfinal(modeltot, i, k - 3) * FEFElem(modeltot, i, m)
                    Next k
                Next i

                'X -----force is same>>>>>>VERIFIED
                For i = 7 To 9
                    For k = 7 To 9
                        FEFglobal(modeltot, k, m) = FEFglobal(modeltot, k, m) + tfinal(modeltot, i, k - 6) * FEFElem(modeltot, i, m)
                    Next k
                Next i

                'Theta X -----force is same>>>>>>VERIFIED
                For i = 10 To 12
                    For k = 10 To 12
                        FEFglobal(modeltot, k, m) = FEFglobal(modeltot, k, m) + tfinal(modeltot, i, k - 9) * FEFElem(modeltot, i, m)
                    Next k
                Next i

            Next modeltot
        Next m

    End Sub
End Class
