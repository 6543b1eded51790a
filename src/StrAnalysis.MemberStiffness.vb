' Builds a 12-by-12 stiffness matrix in global axes for every defined member, using node
' coordinates, the roll angle beta, and section and material properties. matrixpreparation handles
' one member at a time. It derives the member's direction cosines and a 3-by-3 rotation stored
' flat in T, and fills the local matrix kinitial according to the end-condition string in
' membertype. It then forms k by applying the rotation blocks on both sides of kinitial. All
' results stay in class-level arrays whose first index is the member number: T, Kfactor, kinitial,
' tfinalinv, tfinal and k.
Partial Class StrAnalysis
    Inherits System.Windows.Forms.Form
    '---Declare input variables---
    'Jointinfo variables
    'Memberinfo variables
    'Materialinfo variables
    'Section variables

    'Declare variables

    Public Sub matrixpreparation()
        ' Runs before any member is handled. The code below writes only the nonzero kinitial
        ' entries and adds into k with +=, so both arrays must hold zeros for each member when the
        ' loop reaches it.
        redim4()
        Dim xi As Double, yi As Double, zi As Double, xj As Double, yj As Double, zj As Double 'x,y,z coordinates of nodes inode and jnode [metres]
        Dim c As Double, s As Double
        Dim dircosx() As Double, dircosy() As Double, dircosz() As Double, dircosyprime() As Double
        ' Sized to maxelementno so that member i uses slot i, and slot 0 is never written. These
        ' arrays are local to the call, so only T keeps the orientation afterwards.
        ReDim dircosx(maxelementno), dircosy(maxelementno), dircosz(maxelementno), dircosyprime(maxelementno)

        'Transformation of axes (DOF local to global)


        For i = 1 To maxelementno
            ' A zero first-node entry marks an unused member slot. The jump to label 50 skips all
            ' work, leaving T, kinitial and k for that slot untouched.
            If element(i, 1) = 0 Then GoTo 50 'if does not exist, continue to next element.setup local stiffness matrix for wach member in axes defined wrt beam's neutral axis for local x-y-z ('k)
            xi = node(element(i, 1), 1)
            xj = node(element(i, 2), 1)
            yi = node(element(i, 1), 2)
            yj = node(element(i, 2), 2)
            zi = node(element(i, 1), 3)
            zj = node(element(i, 2), 3)
            ' beta(i) rolls the local y and z axes about the member axis. With beta = 0, c = 1 and
            ' s = 0, and the general branch below then makes local y horizontal.
            c = Math.Cos(beta(i)) 'angle_ beta should be in radians
            s = Math.Sin(beta(i))

            'direction cosines
            dircosx(i) = (xj - xi) / (((xj - xi) ^ 2 + (yj - yi) ^ 2 + (zj - zi) ^ 2) ^ 0.5)
            ' Each cosine divides by the member length taken from the coordinates, so the three
            ' form a unit vector from the first node to the second. Coincident nodes give 0/0,
            ' which in Double arithmetic yields NaN rather than an exception.
            dircosy(i) = (yj - yi) / (((xj - xi) ^ 2 + (yj - yi) ^ 2 + (zj - zi) ^ 2) ^ 0.5)
            dircosz(i) = (zj - zi) / (((xj - xi) ^ 2 + (yj - yi) ^ 2 + (zj - zi) ^ 2) ^ 0.5)
            ' This is the member axis projected onto the global x-y plane, equal to sqrt(cx^2 +
            ' cy^2). It is the divisor in the general T formulas. Example: a member from (0,0,0)
            ' to (3,0,4) has cx = 0.6, cz = 0.8 and dircosyprime = 0.6.
            dircosyprime(i) = (1 - dircosz(i) ^ 2) ^ 0.5
            'End
            'Setup transformation matrix [T] for each member
            If (dircosy(i) = 0 Or dircosz(i) = 0) And (Math.Abs(dircosz(i)) = 1) Then
                ' This branch is taken only when |dircosz| is exactly 1, that is, when the member
                ' lies along global z; dircosz is then nonzero, so the test also requires dircosy
                ' = 0. Here dircosyprime is 0, so fixed formulas replace the general ones. Read
                ' row by row as a 3x3 matrix, T has the local x, y and z axes as its columns, in
                ' global components; for dircosz = 1 and beta = 0 these are (0,0,1), (0,1,0) and
                ' (-1,0,0).
                T(i, 1) = 0
                T(i, 2) = -dircosz(i) * s
                T(i, 3) = -dircosz(i) * c
                T(i, 4) = 0
                T(i, 5) = c
                T(i, 6) = -s
                T(i, 7) = dircosz(i)
                T(i, 8) = 0
                T(i, 9) = 0
            Else
                ' In the general case, column 1 of T (T1, T4, T7) is the member direction, and
                ' columns 2 and 3 are local y and z rotated by beta. Example: a member along
                ' global x (cx = 1, cy = cz = 0, dircosyprime = 1) with beta = 0 gives local y =
                ' (0,1,0) and local z = (0,0,1), so T is the identity.
                T(i, 1) = dircosx(i)
                T(i, 2) = -(dircosy(i) * c + dircosx(i) * dircosz(i) * s) / dircosyprime(i)
                T(i, 3) = (dircosy(i) * s - dircosx(i) * dircosz(i) * c) / dircosyprime(i)
                T(i, 4) = dircosy(i)
                T(i, 5) = (dircosx(i) * c - dircosy(i) * dircosz(i) * s) / dircosyprime(i)
                T(i, 6) = -(dircosx(i) * s + dircosy(i) * dircosz(i) * c) / dircosyprime(i)
                T(i, 7) = dircosz(i)
                T(i, 8) = dircosyprime(i) * s
                T(i, 9) = dircosyprime(i) * c
            End If
            'End

            'Assemble local element stiffness matrix in local coordinate axes
            Select Case membertype(i)
                ' Local order is translations x, y, z and then rotations x, y, z at the first node
                ' (1 to 6), repeated at the second node (7 to 12). The axial terms at 1 and 7 and
                ' the torsion terms at 4 and 10 bear this out. This case couples all twelve.
                Case "Fixed-Fixed"
                    'calculate as beam
                    Dim fy, fz As Double
                    'Calculate shear form-factors
                    If Az(i) = 0 Then
                        ' fy and fz are shear-deformation ratios of the form 12EI/(G A L^2). A
                        ' zero shear area sets the ratio to 0, which removes shear flexibility
                        ' from the terms below instead of dividing by zero.
                        fy = 0
                    Else
                        fy = 12 * E(i) * Iy(i) / l(i) ^ 2 / G(i) / Az(i)
                    End If
                    ' fz pairs Iz with Ay and divides the Iz bending terms, while fy pairs Iy with
                    ' Az and divides the Iy terms.
                    If Ay(i) = 0 Then fz = 0 Else fz = 12 * E(i) * Iz(i) / (l(i) ^ 2) / G(i) / Ay(i)
                    'Setup Kfactor
                    Kfactor(i, 1) = E(i) * A(i, 0) / l(i)
                    ' Kfactor slots, shared by every case, are as follows. Slot 1 is axial EA/L; 2
                    ' and 3 are transverse 12EI/L^3 for Iz and Iy; 4 is torsion GJ/L, with Ix as
                    ' the torsion constant; 5 and 6 are near-end bending 4EI/L; 7 and 8 are
                    ' 6EI/L^2 coupling, and slot 8 is negative here. Example: fz = 0.1 reduces
                    ' Kfactor(i,2) to 12EIz/L^3/1.1.
                    Kfactor(i, 2) = 12 * E(i) * Iz(i) / l(i) ^ 3 / (1 + fz)
                    Kfactor(i, 3) = 12 * E(i) * Iy(i) / l(i) ^ 3 / (1 + fy)
                    Kfactor(i, 4) = G(i) * Ix(i) / l(i)
                    Kfactor(i, 5) = 4 * E(i) * Iy(i) / l(i) / (1 + fy)
                    Kfactor(i, 6) = 4 * E(i) * Iz(i) / l(i) / (1 + fz)
                    Kfactor(i, 7) = 6 * E(i) * Iz(i) / (l(i) ^ 2) / (1 + fz)
                    Kfactor(i, 8) = -6 * E(i) * Iy(i) / (l(i) ^ 2) / (1 + fy)
                    ''===
                    'Assemble local stiffness matrix (12x12 for 3D analysis)
                    kinitial(i, 1, 1) = Kfactor(i, 1)
                    ' Only nonzero entries are written, and the matrix is symmetric: each (r, c)
                    ' entry set in this case has its (c, r) counterpart set as well.
                    kinitial(i, 1, 7) = -Kfactor(i, 1)
                    kinitial(i, 2, 2) = Kfactor(i, 2)
                    kinitial(i, 2, 6) = Kfactor(i, 7)
                    kinitial(i, 2, 8) = -Kfactor(i, 2)
                    kinitial(i, 2, 12) = Kfactor(i, 7)
                    kinitial(i, 3, 3) = Kfactor(i, 3)
                    kinitial(i, 3, 5) = Kfactor(i, 8)
                    kinitial(i, 3, 9) = -Kfactor(i, 3)
                    kinitial(i, 3, 11) = Kfactor(i, 8)
                    kinitial(i, 4, 4) = Kfactor(i, 4)
                    kinitial(i, 4, 10) = -Kfactor(i, 4)
                    kinitial(i, 5, 3) = Kfactor(i, 8)
                    ' Scaling Kfactor 5 by (4 + fy)/4 gives EIy(4 + fy)/(L(1 + fy)) on the
                    ' diagonal, and the (2 - fy) form gives the far-end coupling. With fy = 0
                    ' these are 4EIy/L and 2EIy/L; with fy = 0.5 they are 3EIy/L and EIy/L.
                    kinitial(i, 5, 5) = Kfactor(i, 5) / 4 * (4 + fy)
                    kinitial(i, 5, 9) = -Kfactor(i, 8)
                    kinitial(i, 5, 11) = Kfactor(i, 5) / 4 * (2 - fy)
                    kinitial(i, 6, 2) = Kfactor(i, 7)
                    kinitial(i, 6, 6) = Kfactor(i, 6) / 4 * (4 + fz)
                    kinitial(i, 6, 8) = -Kfactor(i, 7)
                    kinitial(i, 6, 12) = Kfactor(i, 6) / 4 * (2 - fz)
                    kinitial(i, 7, 7) = Kfactor(i, 1)
                    kinitial(i, 7, 1) = -Kfactor(i, 1)
                    kinitial(i, 8, 2) = -Kfactor(i, 2)
                    kinitial(i, 8, 6) = -Kfactor(i, 7)
                    kinitial(i, 8, 8) = Kfactor(i, 2)
                    kinitial(i, 8, 12) = -Kfactor(i, 7)
                    kinitial(i, 9, 3) = -Kfactor(i, 3)
                    kinitial(i, 9, 5) = -Kfactor(i, 8)
                    kinitial(i, 9, 9) = Kfactor(i, 3)
                    kinitial(i, 9, 11) = -Kfactor(i, 8)
                    kinitial(i, 10, 4) = -Kfactor(i, 4)
                    kinitial(i, 10, 10) = Kfactor(i, 4)
                    kinitial(i, 11, 3) = Kfactor(i, 8)
                    kinitial(i, 11, 5) = Kfactor(i, 5) / 4 * (2 - fy)
                    kinitial(i, 11, 9) = -Kfactor(i, 8)
                    kinitial(i, 11, 11) = Kfactor(i, 5) / 4 * (4 + fy)
                    kinitial(i, 12, 2) = Kfactor(i, 7)
                    kinitial(i, 12, 6) = Kfactor(i, 6) / 4 * (2 - fz)
                    kinitial(i, 12, 8) = -Kfactor(i, 7)
                    kinitial(i, 12, 12) = Kfactor(i, 6) / 4 * (4 + fz)
                ' Rotations at the first node (4, 5, 6) get no entries, so that end carries no
                ' moment. Bending uses the 3EI/L^3, 3EI/L^2 and 3EI/L stiffnesses without shear
                ' factors. Kfactor(i,8) is positive in this case, so its coupling signs are
                ' applied on the kinitial entries instead.
                Case "Pinned-Fixed"
                    'calculate as beam
                    'Setup Kfactor
                    Kfactor(i, 1) = E(i) * A(i, 0) / l(i)
                    Kfactor(i, 2) = 3 * E(i) * Iz(i) / l(i) ^ 3
                    Kfactor(i, 3) = 3 * E(i) * Iy(i) / l(i) ^ 3
                    Kfactor(i, 4) = G(i) * Ix(i) / l(i)
                    Kfactor(i, 5) = 3 * E(i) * Iy(i) / l(i)
                    Kfactor(i, 6) = 3 * E(i) * Iz(i) / l(i)
                    Kfactor(i, 7) = 3 * E(i) * Iz(i) / (l(i) ^ 2)
                    Kfactor(i, 8) = 3 * E(i) * Iy(i) / (l(i) ^ 2)
                    ''===
                    'Assemble local stiffness matrix (12x12 for 3D analysis)
                    kinitial(i, 1, 1) = Kfactor(i, 1)
                    kinitial(i, 1, 7) = -Kfactor(i, 1)
                    kinitial(i, 7, 7) = Kfactor(i, 1)
                    kinitial(i, 7, 1) = -Kfactor(i, 1)
                    kinitial(i, 2, 2) = Kfactor(i, 2)
                    kinitial(i, 2, 8) = -Kfactor(i, 2)
                    kinitial(i, 2, 12) = Kfactor(i, 7)
                    kinitial(i, 3, 3) = Kfactor(i, 3)
                    kinitial(i, 3, 9) = -Kfactor(i, 3)
                    kinitial(i, 3, 11) = -Kfactor(i, 8)
                    kinitial(i, 8, 2) = -Kfactor(i, 2)
                    kinitial(i, 8, 8) = Kfactor(i, 2)
                    kinitial(i, 8, 12) = -Kfactor(i, 7)
                    kinitial(i, 9, 3) = -Kfactor(i, 3)
                    kinitial(i, 9, 9) = Kfactor(i, 3)
                    kinitial(i, 9, 11) = Kfactor(i, 8)
                    kinitial(i, 11, 3) = -Kfactor(i, 8)
                    kinitial(i, 11, 9) = Kfactor(i, 8)
                    ' Only rotations 11 and 12 at the second node carry rotational stiffness,
                    ' namely 3EIy/L and 3EIz/L.
                    kinitial(i, 11, 11) = Kfactor(i, 5)
                    kinitial(i, 12, 2) = Kfactor(i, 7)
                    kinitial(i, 12, 8) = -Kfactor(i, 7)
                    kinitial(i, 12, 12) = Kfactor(i, 6)
                ' This mirrors the previous case. The second node's rotations (10 to 12) get no
                ' entries, bending reaches the first node through rotations 5 and 6, and no
                ' torsion entry is placed at either end.
                Case "Fixed-Pinned"
                    'calculate as beam
                    'Setup Kfactor
                    Kfactor(i, 1) = E(i) * A(i, 0) / l(i)
                    Kfactor(i, 2) = 3 * E(i) * Iz(i) / l(i) ^ 3
                    Kfactor(i, 3) = 3 * E(i) * Iy(i) / l(i) ^ 3
                    Kfactor(i, 4) = 0 ' Torsional moment of inertia forces end to be flexible in torsion. therefore zz should be assigned to one end nodal torsion deg freedom
                    Kfactor(i, 5) = 3 * E(i) * Iy(i) / l(i)
                    Kfactor(i, 6) = 3 * E(i) * Iz(i) / l(i)
                    Kfactor(i, 7) = 3 * E(i) * Iz(i) / (l(i) ^ 2)
                    Kfactor(i, 8) = 3 * E(i) * Iy(i) / (l(i) ^ 2)
                    ''===
                    'Assemble local stiffness matrix (12x12 for 3D analysis)
                    kinitial(i, 1, 1) = Kfactor(i, 1)
                    kinitial(i, 1, 7) = -Kfactor(i, 1)
                    kinitial(i, 7, 7) = Kfactor(i, 1)
                    kinitial(i, 7, 1) = -Kfactor(i, 1)
                    kinitial(i, 2, 2) = Kfactor(i, 2)
                    kinitial(i, 2, 8) = -Kfactor(i, 2)
                    kinitial(i, 2, 6) = Kfactor(i, 7)
                    kinitial(i, 3, 3) = Kfactor(i, 3)
                    kinitial(i, 3, 9) = -Kfactor(i, 3)
                    kinitial(i, 3, 5) = -Kfactor(i, 8)
                    kinitial(i, 8, 2) = -Kfactor(i, 2)
                    kinitial(i, 8, 8) = Kfactor(i, 2)
                    kinitial(i, 8, 6) = -Kfactor(i, 7)
                    kinitial(i, 9, 3) = -Kfactor(i, 3)
                    kinitial(i, 9, 9) = Kfactor(i, 3)
                    kinitial(i, 9, 5) = Kfactor(i, 8)
                    kinitial(i, 5, 3) = -Kfactor(i, 8)
                    kinitial(i, 5, 9) = Kfactor(i, 8)
                    kinitial(i, 5, 5) = Kfactor(i, 5)
                    kinitial(i, 6, 2) = Kfactor(i, 7)
                    kinitial(i, 6, 8) = -Kfactor(i, 7)
                    kinitial(i, 6, 6) = Kfactor(i, 6)
                ' Only the four axial entries are written, so the member resists change of length
                ' alone. A membertype string matching none of the four cases writes nothing to
                ' Kfactor or kinitial for this member.
                Case "Pinned-Pinned"
                    'calculate as truss member
                    'Setup Kfactor
                    Kfactor(i, 1) = E(i) * A(i, 0) / l(i)
                    Kfactor(i, 2) = 0
                    Kfactor(i, 3) = 0
                    Kfactor(i, 4) = 0
                    Kfactor(i, 5) = 0
                    Kfactor(i, 6) = 0
                    Kfactor(i, 7) = 0
                    Kfactor(i, 8) = 0
                    ''===
                    'Assemble local stiffness matrix (12x12 for 3D analysis)
                    kinitial(i, 1, 1) = Kfactor(i, 1)
                    kinitial(i, 1, 7) = -Kfactor(i, 1)
                    kinitial(i, 7, 7) = Kfactor(i, 1)
                    kinitial(i, 7, 1) = -Kfactor(i, 1)
            End Select

            'End
            'Transform k initial k' using tfinalinv and post multiply using tinal to compute member stiffness matrix in global coordinate
            Dim m, n As Integer
            ' A fresh all-zero templateK is created each time this Dim runs inside the loop, so
            ' the accumulation below starts clean for every member. Index 0 of each dimension is
            ' unused.
            Dim templateK(12, 12) As Double
            m = 0 'local element stiffness matrix
            n = 0 'tfinal row pointer
            ' tfinalinv(i) holds four stacked copies of T read row-major. Rows 1-3, 4-6, 7-9 and
            ' 10-12 each carry the same 3x3 block, and columns 1-3 are that block's own columns,
            ' which map local vectors to global ones. m stays 0 throughout.
            tfinalinv(i, n + 1, m + 1) = T(i, 1)
            tfinalinv(i, n + 2, m + 1) = T(i, 4)
            tfinalinv(i, n + 3, m + 1) = T(i, 7)
            tfinalinv(i, n + 1, m + 2) = T(i, 2)
            tfinalinv(i, n + 2, m + 2) = T(i, 5)
            tfinalinv(i, n + 3, m + 2) = T(i, 8)
            tfinalinv(i, n + 1, m + 3) = T(i, 3)
            tfinalinv(i, n + 2, m + 3) = T(i, 6)
            tfinalinv(i, n + 3, m + 3) = T(i, 9)
            n = n + 3
            tfinalinv(i, n + 1, m + 1) = T(i, 1)
            tfinalinv(i, n + 2, m + 1) = T(i, 4)
            tfinalinv(i, n + 3, m + 1) = T(i, 7)
            tfinalinv(i, n + 1, m + 2) = T(i, 2)
            tfinalinv(i, n + 2, m + 2) = T(i, 5)
            tfinalinv(i, n + 3, m + 2) = T(i, 8)
            tfinalinv(i, n + 1, m + 3) = T(i, 3)
            tfinalinv(i, n + 2, m + 3) = T(i, 6)
            tfinalinv(i, n + 3, m + 3) = T(i, 9)
            n = n + 3
            tfinalinv(i, n + 1, m + 1) = T(i, 1)
            tfinalinv(i, n + 2, m + 1) = T(i, 4)
            tfinalinv(i, n + 3, m + 1) = T(i, 7)
            tfinalinv(i, n + 1, m + 2) = T(i, 2)
            tfinalinv(i, n + 2, m + 2) = T(i, 5)
            tfinalinv(i, n + 3, m + 2) = T(i, 8)
            tfinalinv(i, n + 1, m + 3) = T(i, 3)
            tfinalinv(i, n + 2, m + 3) = T(i, 6)
            tfinalinv(i, n + 3, m + 3) = T(i, 9)
            n = n + 3

            tfinalinv(i, n + 1, m + 1) = T(i, 1)
            tfinalinv(i, n + 2, m + 1) = T(i, 4)
            tfinalinv(i, n + 3, m + 1) = T(i, 7)
            tfinalinv(i, n + 1, m + 2) = T(i, 2)
            tfinalinv(i, n + 2, m + 2) = T(i, 5)
            tfinalinv(i, n + 3, m + 2) = T(i, 8)
            tfinalinv(i, n + 1, m + 3) = T(i, 3)
            tfinalinv(i, n + 2, m + 3) = T(i, 6)
            tfinalinv(i, n + 3, m + 3) = T(i, 9)

            ' This forms templateK = R times kinitial, where R is the 12x12 block-diagonal matrix
            ' built from the stored 3x3 block. Off-diagonal blocks are zero, so for a row n in
            ' band b only the p in the same band contribute. p is shifted down by 3(b - 1) to
            ' index the stored columns.
            For m = 1 To 12
                For n = 1 To 3
                    For p = 1 To 3
                        templateK(n, m) = templateK(n, m) + tfinalinv(i, n, p) * kinitial(i, p, m)
                    Next
                Next
                For n = 4 To 6
                    For p = 4 To 6
                        templateK(n, m) = templateK(n, m) + tfinalinv(i, n, p - 3) * kinitial(i, p, m)
                    Next
                Next
                For n = 7 To 9
                    For p = 7 To 9
                        templateK(n, m) = templateK(n, m) + tfinalinv(i, n, p - 6) * kinitial(i, p, m)
                    Next
                Next
                For n = 10 To 12
                    For p = 10 To 12
                        templateK(n, m) = templateK(n, m) + tfinalinv(i, n, p - 9) * kinitial(i, p, m)
                    Next
                Next
            Next 'templateK contains [T]'k

            'Finding tfinal
            m = 0 'local element stiffness matrix
            n = 0
            ' Each tfinal(i) band reads T column-major, so each block is the transpose of the
            ' tfinalinv block. Because T's columns are orthogonal unit vectors, this transpose
            ' maps global vectors to local ones.
            tfinal(i, n + 1, m + 1) = T(i, 1)
            tfinal(i, n + 2, m + 1) = T(i, 2)
            tfinal(i, n + 3, m + 1) = T(i, 3)
            tfinal(i, n + 1, m + 2) = T(i, 4)
            tfinal(i, n + 2, m + 2) = T(i, 5)
            tfinal(i, n + 3, m + 2) = T(i, 6)
            tfinal(i, n + 1, m + 3) = T(i, 7)
            tfinal(i, n + 2, m + 3) = T(i, 8)
            tfinal(i, n + 3, m + 3) = T(i, 9)
            n = n + 3
            tfinal(i, n + 1, m + 1) = T(i, 1)
            tfinal(i, n + 2, m + 1) = T(i, 2)
            tfinal(i, n + 3, m + 1) = T(i, 3)
            tfinal(i, n + 1, m + 2) = T(i, 4)
            tfinal(i, n + 2, m + 2) = T(i, 5)
            tfinal(i, n + 3, m + 2) = T(i, 6)
            tfinal(i, n + 1, m + 3) = T(i, 7)
            tfinal(i, n + 2, m + 3) = T(i, 8)
            tfinal(i, n + 3, m + 3) = T(i, 9)
            n = n + 3
            tfinal(i, n + 1, m + 1) = T(i, 1)
            tfinal(i, n + 2, m + 1) = T(i, 2)
            tfinal(i, n + 3, m + 1) = T(i, 3)
            tfinal(i, n + 1, m + 2) = T(i, 4)
            tfinal(i, n + 2, m + 2) = T(i, 5)
            tfinal(i, n + 3, m + 2) = T(i, 6)
            tfinal(i, n + 1, m + 3) = T(i, 7)
            tfinal(i, n + 2, m + 3) = T(i, 8)
            tfinal(i, n + 3, m + 3) = T(i, 9)

            n = n + 3
            tfinal(i, n + 1, m + 1) = T(i, 1)
            tfinal(i, n + 2, m + 1) = T(i, 2)
            tfinal(i, n + 3, m + 1) = T(i, 3)
            tfinal(i, n + 1, m + 2) = T(i, 4)
            tfinal(i, n + 2, m + 2) = T(i, 5)
            tfinal(i, n + 3, m + 2) = T(i, 6)
            tfinal(i, n + 1, m + 3) = T(i, 7)
            tfinal(i, n + 2, m + 3) = T(i, 8)
            tfinal(i, n + 3, m + 3) = T(i, 9)


            ' This completes k(i) = R kinitial R-transposed, the member stiffness in global axes,
            ' using the same band shortcut on the column side. Example: for the member along
            ' global x with beta = 0, T is the identity and k(i) equals kinitial(i).
            For n = 1 To 12
                For m = 1 To 3
                    For p = 1 To 3
                        k(i, n, m) = k(i, n, m) + templateK(n, p) * tfinal(i, p, m)
                    Next
                Next
                For m = 4 To 6
                    For p = 4 To 6
                        k(i, n, m) = k(i, n, m) + templateK(n, p) * tfinal(i, p, m - 3)
                    Next
                Next
                For m = 7 To 9
                    For p = 7 To 9
                        k(i, n, m) = k(i, n, m) + templateK(n, p) * tfinal(i, p, m - 6)
                    Next
                Next
                For m = 10 To 12
                    For p = 10 To 12
                        k(i, n, m) = k(i, n, m) + templateK(n, p) * tfinal(i, p, m - 9)
                    Next
                Next
            Next

50:     Next
    End Sub


End Class
