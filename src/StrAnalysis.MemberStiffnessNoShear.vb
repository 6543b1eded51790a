' Builds a 12 by 12 global stiffness matrix for each connected member of a space frame, using
' bending terms without any shear-deformation correction (for example 12EI/L^3). For each element
' it reads the end node coordinates and the roll angle beta, forms a 3 by 3 direction-cosine
' matrix in T, and copies it into the compact transforms tfinalinv and tfinal. Fixed-Fixed and
' Pinned-Pinned members get their global matrix assembled directly from rotated 3 by 3 blocks.
' Fixed-Pinned and Pinned-Fixed members first fill a local matrix in Kinitial, which is then
' rotated with those transforms. All inputs and results are class-level arrays indexed by element
' number, so node, element, beta, membertype, E, G, A, Ix, Iy, Iz and l must be filled before this
' runs.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class StrAnalysis
    Inherits Form

#Region "Solution"
    ''' <summary>
    ''' Degrees of freedom run start end first (1 to 6), then far end (7 to 12). At each end the
    ''' order is three translations followed by three rotations about the local x, y and z axes, as
    ''' the Kinitial layout below shows.
    ''' </summary>
    Public Sub matrixpreparationwithoutsheardeform()
        Dim x1, y1, z1, x2, y2, z2, ca, b, c As Double
        ' Scratch 3 by 3 blocks, used from index 1 to 3. They live for the whole loop and are
        ' shared by all elements, so every case that feeds the block assembly must overwrite each
        ' entry it uses.
        Dim k123(3, 3), k456(3, 3), k321(3, 3), k654(3, 3), ktemp1(3, 3), ktemp2(3, 3), ktemp3(3, 3), ktemp5(3, 3) As Double
        Dim ktemp4(,) As Double
        Call redim4()
        ' Direction cosines of each member axis and the length of its projection on the global XY
        ' plane. They are local to this call, and only T keeps the result afterwards.
        Dim llp(maxelementno), mmp(maxelementno), nnp(maxelementno), rrp(maxelementno) As Double
        For i = 1 To maxelementno
            ' An element whose first node number is 0 is treated as absent. It is skipped
            ' entirely, so its T, transforms and k keep whatever values they held before.
            If element(i, 1) = 0 Then GoTo skipp
            x1 = node(element(i, 1), 1)
            x2 = node(element(i, 2), 1)
            y1 = node(element(i, 1), 2)
            y2 = node(element(i, 2), 2)
            z1 = node(element(i, 1), 3)
            z2 = node(element(i, 2), 3)
            ' The roll angle beta turns the local y and z axes about the member axis; ca and b are
            ' its cosine and sine.
            ca = Math.Cos(beta(i))
            b = Math.Sin(beta(i))
            ' Unit vector from node 1 to node 2. Example: nodes (0,0,0) and (3,4,0) give a length
            ' of 5, so l = 0.6, m = 0.8 and n = 0. Coincident nodes give 0/0, and Double division
            ' then yields NaN instead of throwing.
            llp(i) = (x2 - x1) / ((x2 - x1) ^ 2 + (y2 - y1) ^ 2 + (z2 - z1) ^ 2) ^ 0.5
            mmp(i) = (y2 - y1) / ((x2 - x1) ^ 2 + (y2 - y1) ^ 2 + (z2 - z1) ^ 2) ^ 0.5
            nnp(i) = (z2 - z1) / ((x2 - x1) ^ 2 + (y2 - y1) ^ 2 + (z2 - z1) ^ 2) ^ 0.5
            ' rrp is the length of the axis projected on the XY plane. It is 1 for a horizontal
            ' member and 0 for one along global Z.
            rrp(i) = ((1 - nnp(i) ^ 2)) ^ 0.5

            ' A member along global Z has |n| = 1 and rrp = 0, and the general formulas divide by
            ' rrp, so this branch uses fixed axes instead. Example with n = 1 and beta = 0: local
            ' x = (0,0,1), local y = (T2,T5,T8) = (0,1,0), local z = (T3,T6,T9) = (-1,0,0), which
            ' is right-handed.
            If (mmp(i) = 0 Or nnp(i) = 0) And (Math.Abs(nnp(i)) = 1) Then
                T(i, 1) = 0
                T(i, 2) = -nnp(i) * b
                T(i, 3) = -nnp(i) * ca
                T(i, 4) = 0
                T(i, 5) = ca
                T(i, 6) = -b
                T(i, 7) = nnp(i)
                T(i, 8) = 0
                T(i, 9) = 0
            Else
                ' T is read row-major as a 3 by 3 matrix whose columns are the local x, y and z
                ' axes in global terms. Example for l = 0.6, m = 0.8, n = 0, beta = 0: x =
                ' (0.6,0.8,0), y = (-0.8,0.6,0), z = (0,0,1).
                T(i, 1) = llp(i)
                T(i, 2) = -(mmp(i) * ca + llp(i) * nnp(i) * b) / rrp(i)
                T(i, 3) = (mmp(i) * b - llp(i) * nnp(i) * ca) / rrp(i)
                T(i, 4) = mmp(i)
                T(i, 5) = (llp(i) * ca - mmp(i) * nnp(i) * b) / rrp(i)
                T(i, 6) = -(llp(i) * b + mmp(i) * nnp(i) * ca) / rrp(i)
                T(i, 7) = nnp(i)
                T(i, 8) = (rrp(i) * b)
                T(i, 9) = (rrp(i) * ca)
            End If
            ' Only these four strings are handled. Any other membertype leaves Kfactor, Kinitial
            ' and k untouched for the element, but T and both transforms are still written below.
            Select Case membertype(i)
                Case "Fixed-Fixed"
                    ' Factors: 1 axial EA/L, 2 and 3 shear stiffness 12EI/L^3 about z and y, 4
                    ' torsion GJ/L, 5 and 6 near-end rotation 4EI/L about y and z, 7 and 8 the
                    ' 6EI/L^2 couplings. Factor 8 is negative because the z translation couples to
                    ' the y rotation with the opposite sign. l(i) is used as given and is not
                    ' recomputed from the node distance.
                    Kfactor(i, 1) = E(i) * A(i, 0) / l(i)
                    Kfactor(i, 2) = 12 * E(i) * Iz(i) / l(i) ^ 3
                    Kfactor(i, 3) = 12 * E(i) * Iy(i) / l(i) ^ 3
                    Kfactor(i, 4) = G(i) * Ix(i) / l(i)
                    Kfactor(i, 5) = 4 * E(i) * Iy(i) / l(i)
                    Kfactor(i, 6) = 4 * E(i) * Iz(i) / l(i)
                    Kfactor(i, 7) = 6 * E(i) * Iz(i) / l(i) ^ 2
                    Kfactor(i, 8) = -6 * E(i) * Iy(i) / l(i) ^ 2

                    ' Local 12 by 12 matrix for a member fixed at both ends. Entries pair a DOF at
                    ' one end with the same or coupled DOF at the other, and each off-diagonal
                    ' term is mirrored, so the matrix is symmetric.
                    Kinitial(i, 1, 1) = Kfactor(i, 1)   'case1
                    Kinitial(i, 1, 7) = -Kfactor(i, 1)  'case1

                    Kinitial(i, 2, 2) = Kfactor(i, 2)  'case1
                    Kinitial(i, 2, 6) = Kfactor(i, 7)   'case1
                    Kinitial(i, 2, 8) = -Kfactor(i, 2)  'case1
                    Kinitial(i, 2, 12) = Kfactor(i, 7) 'case3



                    Kinitial(i, 3, 3) = Kfactor(i, 3)  'case1
                    Kinitial(i, 3, 5) = Kfactor(i, 8)   'case1
                    Kinitial(i, 3, 9) = -Kfactor(i, 3)  'case1
                    Kinitial(i, 3, 11) = Kfactor(i, 8) 'case3



                    Kinitial(i, 4, 4) = Kfactor(i, 4) 'case1
                    Kinitial(i, 4, 10) = -Kfactor(i, 4)   'case1

                    Kinitial(i, 5, 3) = Kfactor(i, 8)   'case1
                    Kinitial(i, 5, 5) = Kfactor(i, 5) 'case1
                    Kinitial(i, 5, 9) = -Kfactor(i, 8)  'case1
                    ' The far-end rotational coupling is half the near-end value: 4EI/L divided by
                    ' 2 gives 2EI/L.
                    Kinitial(i, 5, 11) = Kfactor(i, 5) / 2 'case3


                    Kinitial(i, 6, 2) = Kfactor(i, 7)   'case1
                    Kinitial(i, 6, 6) = Kfactor(i, 6)   'case1
                    Kinitial(i, 6, 8) = -Kfactor(i, 7)  'case1
                    Kinitial(i, 6, 12) = Kfactor(i, 6) / 2  'case3


                    Kinitial(i, 7, 7) = Kfactor(i, 1)  'case1
                    Kinitial(i, 7, 1) = -Kfactor(i, 1) 'case1

                    Kinitial(i, 8, 2) = -Kfactor(i, 2) 'case1
                    Kinitial(i, 8, 6) = -Kfactor(i, 7) 'case1
                    Kinitial(i, 8, 8) = Kfactor(i, 2)   'case1
                    Kinitial(i, 8, 12) = -Kfactor(i, 7)    'case1

                    Kinitial(i, 9, 3) = -Kfactor(i, 3) 'case1
                    Kinitial(i, 9, 5) = -Kfactor(i, 8)  'case1
                    Kinitial(i, 9, 9) = Kfactor(i, 3)  'case1
                    Kinitial(i, 9, 11) = -Kfactor(i, 8)     'case1

                    Kinitial(i, 10, 4) = -Kfactor(i, 4) 'case1
                    Kinitial(i, 10, 10) = Kfactor(i, 4)    'case1

                    Kinitial(i, 11, 3) = Kfactor(i, 8)    'case1
                    Kinitial(i, 11, 5) = Kfactor(i, 5) / 2   'case1
                    Kinitial(i, 11, 9) = -Kfactor(i, 8)   'case1
                    Kinitial(i, 11, 11) = Kfactor(i, 5)   'case3

                    Kinitial(i, 12, 2) = Kfactor(i, 7)    'case1
                    Kinitial(i, 12, 6) = Kfactor(i, 6) / 2 'case1
                    Kinitial(i, 12, 8) = -Kfactor(i, 7)   'case1
                    Kinitial(i, 12, 12) = Kfactor(i, 6)   'case3

                    ' Translation-translation block in global axes, R times diag(K1, K2, K3) times
                    ' R transposed. Each entry (a, b) adds K1 * x_a * x_b + K2 * y_a * y_b + K3 *
                    ' z_a * z_b, where x, y and z are the local axes stored as columns of T.
                    k123(1, 1) = Kfactor(i, 1) * T(i, 1) * T(i, 1) + Kfactor(i, 2) * T(i, 2) * T(i, 2) + Kfactor(i, 3) * T(i, 3) * T(i, 3)
                    k123(2, 1) = Kfactor(i, 1) * T(i, 4) * T(i, 1) + Kfactor(i, 2) * T(i, 5) * T(i, 2) + Kfactor(i, 3) * T(i, 6) * T(i, 3)
                    k123(3, 1) = Kfactor(i, 1) * T(i, 7) * T(i, 1) + Kfactor(i, 2) * T(i, 8) * T(i, 2) + Kfactor(i, 3) * T(i, 9) * T(i, 3)
                    k123(1, 2) = Kfactor(i, 1) * T(i, 1) * T(i, 4) + Kfactor(i, 2) * T(i, 2) * T(i, 5) + Kfactor(i, 3) * T(i, 3) * T(i, 6)
                    k123(2, 2) = Kfactor(i, 1) * T(i, 4) * T(i, 4) + Kfactor(i, 2) * T(i, 5) * T(i, 5) + Kfactor(i, 3) * T(i, 6) * T(i, 6)
                    k123(3, 2) = Kfactor(i, 1) * T(i, 7) * T(i, 4) + Kfactor(i, 2) * T(i, 8) * T(i, 5) + Kfactor(i, 3) * T(i, 9) * T(i, 6)
                    k123(1, 3) = Kfactor(i, 1) * T(i, 1) * T(i, 7) + Kfactor(i, 2) * T(i, 2) * T(i, 8) + Kfactor(i, 3) * T(i, 3) * T(i, 9)
                    k123(2, 3) = Kfactor(i, 1) * T(i, 4) * T(i, 7) + Kfactor(i, 2) * T(i, 5) * T(i, 8) + Kfactor(i, 3) * T(i, 6) * T(i, 9)
                    k123(3, 3) = Kfactor(i, 1) * T(i, 7) * T(i, 7) + Kfactor(i, 2) * T(i, 8) * T(i, 8) + Kfactor(i, 3) * T(i, 9) * T(i, 9)

                    ' Translation-rotation block R times C times R transposed. C holds K7 at local
                    ' (y translation, z rotation) and K8 at (z translation, y rotation), so entry
                    ' (a, b) is K7 * y_a * z_b + K8 * z_a * y_b. It is not symmetric.
                    ktemp1(1, 1) = Kfactor(i, 7) * T(i, 2) * T(i, 3) + Kfactor(i, 8) * T(i, 3) * T(i, 2)
                    ktemp1(2, 1) = Kfactor(i, 7) * T(i, 5) * T(i, 3) + Kfactor(i, 8) * T(i, 6) * T(i, 2)
                    ktemp1(3, 1) = Kfactor(i, 7) * T(i, 8) * T(i, 3) + Kfactor(i, 8) * T(i, 9) * T(i, 2)
                    ktemp1(1, 2) = Kfactor(i, 7) * T(i, 2) * T(i, 6) + Kfactor(i, 8) * T(i, 3) * T(i, 5)
                    ktemp1(2, 2) = Kfactor(i, 7) * T(i, 5) * T(i, 6) + Kfactor(i, 8) * T(i, 6) * T(i, 5)
                    ktemp1(3, 2) = Kfactor(i, 7) * T(i, 8) * T(i, 6) + Kfactor(i, 8) * T(i, 9) * T(i, 5)
                    ktemp1(1, 3) = Kfactor(i, 7) * T(i, 2) * T(i, 9) + Kfactor(i, 8) * T(i, 3) * T(i, 8)
                    ktemp1(2, 3) = Kfactor(i, 7) * T(i, 5) * T(i, 9) + Kfactor(i, 8) * T(i, 6) * T(i, 8)
                    ktemp1(3, 3) = Kfactor(i, 7) * T(i, 8) * T(i, 9) + Kfactor(i, 8) * T(i, 9) * T(i, 8)

                    ' Near-end rotation block R times diag(GJ/L, 4EIy/L, 4EIz/L) times R
                    ' transposed, built the same way as k123.
                    ktemp2(1, 1) = Kfactor(i, 4) * T(i, 1) * T(i, 1) + Kfactor(i, 5) * T(i, 2) * T(i, 2) + Kfactor(i, 6) * T(i, 3) * T(i, 3)
                    ktemp2(2, 1) = Kfactor(i, 4) * T(i, 4) * T(i, 1) + Kfactor(i, 5) * T(i, 5) * T(i, 2) + Kfactor(i, 6) * T(i, 6) * T(i, 3)
                    ktemp2(3, 1) = Kfactor(i, 4) * T(i, 7) * T(i, 1) + Kfactor(i, 5) * T(i, 8) * T(i, 2) + Kfactor(i, 6) * T(i, 9) * T(i, 3)
                    ktemp2(1, 2) = Kfactor(i, 4) * T(i, 1) * T(i, 4) + Kfactor(i, 5) * T(i, 2) * T(i, 5) + Kfactor(i, 6) * T(i, 3) * T(i, 6)
                    ktemp2(2, 2) = Kfactor(i, 4) * T(i, 4) * T(i, 4) + Kfactor(i, 5) * T(i, 5) * T(i, 5) + Kfactor(i, 6) * T(i, 6) * T(i, 6)
                    ktemp2(3, 2) = Kfactor(i, 4) * T(i, 7) * T(i, 4) + Kfactor(i, 5) * T(i, 8) * T(i, 5) + Kfactor(i, 6) * T(i, 9) * T(i, 6)
                    ktemp2(1, 3) = Kfactor(i, 4) * T(i, 1) * T(i, 7) + Kfactor(i, 5) * T(i, 2) * T(i, 8) + Kfactor(i, 6) * T(i, 3) * T(i, 9)
                    ktemp2(2, 3) = Kfactor(i, 4) * T(i, 4) * T(i, 7) + Kfactor(i, 5) * T(i, 5) * T(i, 8) + Kfactor(i, 6) * T(i, 6) * T(i, 9)
                    ktemp2(3, 3) = Kfactor(i, 4) * T(i, 7) * T(i, 7) + Kfactor(i, 5) * T(i, 8) * T(i, 8) + Kfactor(i, 6) * T(i, 9) * T(i, 9)

                    ' Far-end rotation block reuses ktemp2. Halving makes the bending terms 2EI/L,
                    ' and subtracting 3 * K4 * x_a * x_b first turns the torsion term into (K4 -
                    ' 3K4) / 2 = -GJ/L. So this equals R times diag(-GJ/L, 2EIy/L, 2EIz/L) times R
                    ' transposed.
                    ktemp3(1, 1) = (ktemp2(1, 1) - 3 * Kfactor(i, 4) * T(i, 1) * T(i, 1)) / 2
                    ktemp3(2, 1) = (ktemp2(2, 1) - 3 * Kfactor(i, 4) * T(i, 4) * T(i, 1)) / 2
                    ktemp3(3, 1) = (ktemp2(3, 1) - 3 * Kfactor(i, 4) * T(i, 7) * T(i, 1)) / 2
                    ktemp3(1, 2) = (ktemp2(1, 2) - 3 * Kfactor(i, 4) * T(i, 1) * T(i, 4)) / 2
                    ktemp3(2, 2) = (ktemp2(2, 2) - 3 * Kfactor(i, 4) * T(i, 4) * T(i, 4)) / 2
                    ktemp3(3, 2) = (ktemp2(3, 2) - 3 * Kfactor(i, 4) * T(i, 7) * T(i, 4)) / 2
                    ktemp3(1, 3) = (ktemp2(1, 3) - 3 * Kfactor(i, 4) * T(i, 1) * T(i, 7)) / 2
                    ktemp3(2, 3) = (ktemp2(2, 3) - 3 * Kfactor(i, 4) * T(i, 4) * T(i, 7)) / 2
                    ktemp3(3, 3) = (ktemp2(3, 3) - 3 * Kfactor(i, 4) * T(i, 7) * T(i, 7)) / 2

                ' Start end released in rotation. Bending terms use the 3EI forms, and only the
                ' far-end rotations 11 and 12 carry rotational stiffness.
                Case "Pinned-Fixed"
                    Kfactor(i, 1) = E(i) * A(i, 0) / l(i)
                    ' With one end pinned, the transverse stiffness drops from 12EI/L^3 to
                    ' 3EI/L^3. The coupling becomes 3EI/L^2 and the far-end rotation 3EI/L.
                    Kfactor(i, 2) = 3 * E(i) * Iz(i) / l(i) ^ 3
                    Kfactor(i, 3) = 3 * E(i) * Iy(i) / l(i) ^ 3
                    Kfactor(i, 4) = G(i) * Ix(i) / l(i)
                    Kfactor(i, 5) = 3 * E(i) * Iy(i) / l(i)
                    Kfactor(i, 6) = 3 * E(i) * Iz(i) / l(i)
                    Kfactor(i, 7) = 3 * E(i) * Iz(i) / l(i) ^ 2
                    Kfactor(i, 8) = 3 * E(i) * Iy(i) / l(i) ^ 2


                    ' Only axial and bending entries are written for this case. Rows and columns
                    ' 4, 5, 6 and 10 receive no values here, and the sign of the z/y coupling is
                    ' applied in the entries themselves.
                    Kinitial(i, 1, 1) = Kfactor(i, 1)   'case1
                    Kinitial(i, 1, 7) = -Kfactor(i, 1)  'case1

                    Kinitial(i, 7, 7) = Kfactor(i, 1)  'case1
                    Kinitial(i, 7, 1) = -Kfactor(i, 1) 'case1


                    Kinitial(i, 2, 2) = Kfactor(i, 2)  'case1
                    Kinitial(i, 2, 8) = -Kfactor(i, 2)  'case1
                    Kinitial(i, 2, 12) = Kfactor(i, 7) 'case3


                    Kinitial(i, 3, 3) = Kfactor(i, 3)  'case1
                    Kinitial(i, 3, 9) = -Kfactor(i, 3)  'case1
                    Kinitial(i, 3, 11) = -Kfactor(i, 8) 'case3

                    Kinitial(i, 8, 2) = -Kfactor(i, 2) 'case1
                    Kinitial(i, 8, 8) = Kfactor(i, 2)   'case1
                    Kinitial(i, 8, 12) = -Kfactor(i, 7)    'case1

                    Kinitial(i, 9, 3) = -Kfactor(i, 3) 'case1
                    Kinitial(i, 9, 9) = Kfactor(i, 3)  'case1
                    Kinitial(i, 9, 11) = Kfactor(i, 8) 'case1

                    Kinitial(i, 11, 3) = -Kfactor(i, 8)   'case1
                    Kinitial(i, 11, 9) = Kfactor(i, 8)  'case1
                    Kinitial(i, 11, 11) = Kfactor(i, 5) 'case3

                    Kinitial(i, 12, 2) = Kfactor(i, 7) 'case1
                    Kinitial(i, 12, 8) = -Kfactor(i, 7) 'case1
                    Kinitial(i, 12, 12) = Kfactor(i, 6) 'case3

                ' Far end released in rotation. Stiffness is the mirror of Pinned-Fixed, moved
                ' onto start rotations 5 and 6, and the torsion factor is set to 0.
                Case "Fixed-Pinned"
                    Kfactor(i, 1) = E(i) * A(i, 0) / l(i)
                    Kfactor(i, 2) = 3 * E(i) * Iz(i) / l(i) ^ 3
                    Kfactor(i, 3) = 3 * E(i) * Iy(i) / l(i) ^ 3
                    Kfactor(i, 4) = 0
                    Kfactor(i, 5) = 3 * E(i) * Iy(i) / l(i)
                    Kfactor(i, 6) = 3 * E(i) * Iz(i) / l(i)
                    Kfactor(i, 7) = 3 * E(i) * Iz(i) / l(i) ^ 2
                    Kfactor(i, 8) = 3 * E(i) * Iy(i) / l(i) ^ 2


                    Kinitial(i, 1, 1) = Kfactor(i, 1)   'case1
                    Kinitial(i, 1, 7) = -Kfactor(i, 1)  'case1

                    Kinitial(i, 7, 7) = Kfactor(i, 1)  'case1
                    Kinitial(i, 7, 1) = -Kfactor(i, 1) 'case1


                    Kinitial(i, 2, 2) = Kfactor(i, 2)  'case1
                    Kinitial(i, 2, 8) = -Kfactor(i, 2)  'case1
                    Kinitial(i, 2, 6) = Kfactor(i, 7)


                    Kinitial(i, 3, 3) = Kfactor(i, 3)  'case1
                    Kinitial(i, 3, 9) = -Kfactor(i, 3)  'case1
                    Kinitial(i, 3, 5) = -Kfactor(i, 8)

                    Kinitial(i, 8, 2) = -Kfactor(i, 2) 'case1
                    Kinitial(i, 8, 8) = Kfactor(i, 2)   'case1
                    Kinitial(i, 8, 6) = -Kfactor(i, 7)    'case1

                    Kinitial(i, 9, 3) = -Kfactor(i, 3) 'case1
                    Kinitial(i, 9, 9) = Kfactor(i, 3)  'case1
                    Kinitial(i, 9, 5) = Kfactor(i, 8) 'case1

                    Kinitial(i, 5, 3) = -Kfactor(i, 8)   'case1
                    Kinitial(i, 5, 9) = Kfactor(i, 8)  'case1
                    Kinitial(i, 5, 5) = Kfactor(i, 5) 'case3

                    Kinitial(i, 6, 2) = Kfactor(i, 7) 'case1
                    Kinitial(i, 6, 8) = -Kfactor(i, 7) 'case1
                    Kinitial(i, 6, 6) = Kfactor(i, 6)

                ' Both ends pinned: only the axial factor is nonzero, so the member acts as a
                ' two-force bar.
                Case "Pinned-Pinned"
                    Kfactor(i, 1) = E(i) * A(i, 0) / l(i)
                    Kfactor(i, 2) = 0
                    Kfactor(i, 3) = 0
                    Kfactor(i, 4) = 0
                    Kfactor(i, 5) = 0
                    Kfactor(i, 6) = 0
                    Kfactor(i, 7) = 0
                    Kfactor(i, 8) = 0

                    Kinitial(i, 1, 1) = Kfactor(i, 1)
                    Kinitial(i, 1, 7) = -Kfactor(i, 1)

                    Kinitial(i, 7, 7) = Kfactor(i, 1)
                    Kinitial(i, 7, 1) = -Kfactor(i, 1)

                    ' With K2 and K3 zero, the translation block reduces to EA/L times x times x
                    ' transposed. Example for the x = (0.6,0.8,0) member: entry (1,1) = 0.36 EA/L
                    ' and (1,2) = 0.48 EA/L.
                    k123(1, 1) = Kfactor(i, 1) * T(i, 1) * T(i, 1)
                    k123(2, 1) = Kfactor(i, 1) * T(i, 4) * T(i, 1)
                    k123(3, 1) = Kfactor(i, 1) * T(i, 7) * T(i, 1)
                    k123(1, 2) = Kfactor(i, 1) * T(i, 1) * T(i, 4)
                    k123(2, 2) = Kfactor(i, 1) * T(i, 4) * T(i, 4)
                    k123(3, 2) = Kfactor(i, 1) * T(i, 7) * T(i, 4)
                    k123(1, 3) = Kfactor(i, 1) * T(i, 1) * T(i, 7)
                    k123(2, 3) = Kfactor(i, 1) * T(i, 4) * T(i, 7)
                    k123(3, 3) = Kfactor(i, 1) * T(i, 7) * T(i, 7)

                    ' Clears the rotational blocks because they are shared across elements.
                    ' Without this, values from an earlier Fixed-Fixed element would leak into
                    ' this bar's matrix.
                    For ii = 1 To 3
                        For jj = 1 To 3
                            ktemp1(ii, jj) = 0
                            ktemp2(ii, jj) = 0
                            ktemp3(ii, jj) = 0
                        Next
                    Next


            End Select
            ' Assembles the global matrix directly from the rotated blocks. The layout matches the
            ' local pattern in Kinitial, with signs flipped for the far-end translation rows and
            ' columns.
            If membertype(i) = "Fixed-Fixed" Or membertype(i) = "Pinned-Pinned" Then
                For ii = 1 To 3
                    For jj = 1 To 3
                        ' Transposed copies give the lower-left blocks, so the full matrix stays
                        ' symmetric. k123 is itself symmetric, so k321 equals it.
                        k321(ii, jj) = k123(jj, ii)
                        k654(ii, jj) = ktemp1(jj, ii)
                        k456(ii, jj) = ktemp2(jj, ii)
                        ktemp5(ii, jj) = ktemp3(jj, ii)
                    Next
                Next

                ' Rows 1 to 3 (start translations) hold [k123, ktemp1, -k123, ktemp1] across the
                ' four column blocks.
                For ii = 1 To 3
                    For jj = 1 To 3
                        k(i, ii, jj) = k123(ii, jj)
                    Next
                    For jj = 4 To 6
                        k(i, ii, jj) = ktemp1(ii, jj - 3)
                    Next
                    For jj = 7 To 9
                        k(i, ii, jj) = -k123(ii, jj - 6)
                    Next
                    For jj = 10 To 12
                        k(i, ii, jj) = ktemp1(ii, jj - 9)
                    Next
                Next

                ' Rows 4 to 6 (start rotations) hold [ktemp1 transposed, near rotation, its
                ' negative transposed coupling, far rotation].
                For ii = 4 To 6
                    For jj = 1 To 3
                        k(i, ii, jj) = k654(ii - 3, jj)
                    Next
                    For jj = 4 To 6
                        k(i, ii, jj) = ktemp2(ii - 3, jj - 3)
                    Next
                    For jj = 7 To 9
                        k(i, ii, jj) = -k654(ii - 3, jj - 6)
                    Next
                    For jj = 10 To 12
                        k(i, ii, jj) = ktemp3(ii - 3, jj - 9)
                    Next
                Next

                ' Rows 7 to 9 (far translations) are the negation of rows 1 to 3, except that the
                ' diagonal block is +k123.
                For ii = 7 To 9
                    For jj = 1 To 3
                        k(i, ii, jj) = -k321(ii - 6, jj)
                    Next
                    For jj = 4 To 6
                        k(i, ii, jj) = -ktemp1(ii - 6, jj - 3)
                    Next
                    For jj = 7 To 9
                        k(i, ii, jj) = k123(ii - 6, jj - 6)
                    Next
                    For jj = 10 To 12
                        k(i, ii, jj) = -ktemp1(ii - 6, jj - 9)
                    Next
                Next
                ' Rows 10 to 12 (far rotations) use the transposed far-rotation block in column
                ' block 2 and the near-rotation block on the diagonal.
                For ii = 10 To 12
                    For jj = 1 To 3
                        k(i, ii, jj) = k654(ii - 9, jj)
                    Next
                    For jj = 4 To 6
                        k(i, ii, jj) = ktemp5(ii - 9, jj - 3)
                    Next
                    For jj = 7 To 9
                        k(i, ii, jj) = -k654(ii - 9, jj - 6)
                    Next
                    For jj = 10 To 12
                        k(i, ii, jj) = ktemp2(ii - 9, jj - 9)
                    Next
                Next
            End If

            'Global Rotation Matrix 1
            For jj = 0 To 0 Step 3
                For ii = 0 To 0 Step 3
                    ' tfinalinv stores the block-diagonal 12 by 12 local-to-global rotation in
                    ' compact form. The same 3 by 3 matrix T is repeated in rows 1 to 12, but only
                    ' in columns 1 to 3. Readers subtract the block offset (0, 3, 6 or 9) from the
                    ' column index. These one-pass loops each fill one row block.
                    tfinalinv(i, ii + 1, jj + 1) = T(i, 1)
                    tfinalinv(i, ii + 2, jj + 1) = T(i, 4)
                    tfinalinv(i, ii + 3, jj + 1) = T(i, 7)
                    tfinalinv(i, ii + 1, jj + 2) = T(i, 2)
                    tfinalinv(i, ii + 2, jj + 2) = T(i, 5)
                    tfinalinv(i, ii + 3, jj + 2) = T(i, 8)
                    tfinalinv(i, ii + 1, jj + 3) = T(i, 3)
                    tfinalinv(i, ii + 2, jj + 3) = T(i, 6)
                    tfinalinv(i, ii + 3, jj + 3) = T(i, 9)
                Next

            Next
            ' Second row block (rows 4 to 6), identical to the first.
            For ii = 3 To 3 Step 3
                For jj = 0 To 0 Step 3
                    tfinalinv(i, ii + 1, jj + 1) = T(i, 1)
                    tfinalinv(i, ii + 2, jj + 1) = T(i, 4)
                    tfinalinv(i, ii + 3, jj + 1) = T(i, 7)
                    tfinalinv(i, ii + 1, jj + 2) = T(i, 2)
                    tfinalinv(i, ii + 2, jj + 2) = T(i, 5)
                    tfinalinv(i, ii + 3, jj + 2) = T(i, 8)
                    tfinalinv(i, ii + 1, jj + 3) = T(i, 3)
                    tfinalinv(i, ii + 2, jj + 3) = T(i, 6)
                    tfinalinv(i, ii + 3, jj + 3) = T(i, 9)
                Next

            Next
            ' Third row block (rows 7 to 9).
            For ii = 6 To 6 Step 3
                For jj = 0 To 0 Step 3
                    tfinalinv(i, ii + 1, jj + 1) = T(i, 1)
                    tfinalinv(i, ii + 2, jj + 1) = T(i, 4)
                    tfinalinv(i, ii + 3, jj + 1) = T(i, 7)
                    tfinalinv(i, ii + 1, jj + 2) = T(i, 2)
                    tfinalinv(i, ii + 2, jj + 2) = T(i, 5)
                    tfinalinv(i, ii + 3, jj + 2) = T(i, 8)
                    tfinalinv(i, ii + 1, jj + 3) = T(i, 3)
                    tfinalinv(i, ii + 2, jj + 3) = T(i, 6)
                    tfinalinv(i, ii + 3, jj + 3) = T(i, 9)
                Next

            Next
            ' Fourth row block (rows 10 to 12).
            For ii = 9 To 9 Step 3
                For jj = 0 To 0 Step 3
                    tfinalinv(i, ii + 1, jj + 1) = T(i, 1)
                    tfinalinv(i, ii + 2, jj + 1) = T(i, 4)
                    tfinalinv(i, ii + 3, jj + 1) = T(i, 7)
                    tfinalinv(i, ii + 1, jj + 2) = T(i, 2)
                    tfinalinv(i, ii + 2, jj + 2) = T(i, 5)
                    tfinalinv(i, ii + 3, jj + 2) = T(i, 8)
                    tfinalinv(i, ii + 1, jj + 3) = T(i, 3)
                    tfinalinv(i, ii + 2, jj + 3) = T(i, 6)
                    tfinalinv(i, ii + 3, jj + 3) = T(i, 9)
                Next

            Next

            'Global Rotation Matrix 2
            For jj = 0 To 0 Step 3
                For ii = 0 To 0 Step 3
                    ' tfinal is the transpose of tfinalinv: its rows are the local axes, so it
                    ' maps global vectors to local ones. It uses the same compact layout of
                    ' columns 1 to 3 with the block repeated down the rows.
                    tfinal(i, ii + 1, jj + 1) = T(i, 1)
                    tfinal(i, ii + 2, jj + 1) = T(i, 2)
                    tfinal(i, ii + 3, jj + 1) = T(i, 3)
                    tfinal(i, ii + 1, jj + 2) = T(i, 4)
                    tfinal(i, ii + 2, jj + 2) = T(i, 5)
                    tfinal(i, ii + 3, jj + 2) = T(i, 6)
                    tfinal(i, ii + 1, jj + 3) = T(i, 7)
                    tfinal(i, ii + 2, jj + 3) = T(i, 8)
                    tfinal(i, ii + 3, jj + 3) = T(i, 9)
                Next
            Next


            For jj = 0 To 0 Step 3
                For ii = 3 To 3 Step 3
                    ' Row block for rows 4 to 6.
                    tfinal(i, ii + 1, jj + 1) = T(i, 1)
                    tfinal(i, ii + 2, jj + 1) = T(i, 2)
                    tfinal(i, ii + 3, jj + 1) = T(i, 3)
                    tfinal(i, ii + 1, jj + 2) = T(i, 4)
                    tfinal(i, ii + 2, jj + 2) = T(i, 5)
                    tfinal(i, ii + 3, jj + 2) = T(i, 6)
                    tfinal(i, ii + 1, jj + 3) = T(i, 7)
                    tfinal(i, ii + 2, jj + 3) = T(i, 8)
                    tfinal(i, ii + 3, jj + 3) = T(i, 9)
                Next
            Next

            For jj = 0 To 0 Step 3
                For ii = 6 To 6 Step 3
                    ' Row block for rows 7 to 9.
                    tfinal(i, ii + 1, jj + 1) = T(i, 1)
                    tfinal(i, ii + 2, jj + 1) = T(i, 2)
                    tfinal(i, ii + 3, jj + 1) = T(i, 3)
                    tfinal(i, ii + 1, jj + 2) = T(i, 4)
                    tfinal(i, ii + 2, jj + 2) = T(i, 5)
                    tfinal(i, ii + 3, jj + 2) = T(i, 6)
                    tfinal(i, ii + 1, jj + 3) = T(i, 7)
                    tfinal(i, ii + 2, jj + 3) = T(i, 8)
                    tfinal(i, ii + 3, jj + 3) = T(i, 9)
                Next
            Next

            For jj = 0 To 0 Step 3
                For ii = 9 To 9 Step 3
                    ' Row block for rows 10 to 12.
                    tfinal(i, ii + 1, jj + 1) = T(i, 1)
                    tfinal(i, ii + 2, jj + 1) = T(i, 2)
                    tfinal(i, ii + 3, jj + 1) = T(i, 3)
                    tfinal(i, ii + 1, jj + 2) = T(i, 4)
                    tfinal(i, ii + 2, jj + 2) = T(i, 5)
                    tfinal(i, ii + 3, jj + 2) = T(i, 6)
                    tfinal(i, ii + 1, jj + 3) = T(i, 7)
                    tfinal(i, ii + 2, jj + 3) = T(i, 8)
                    tfinal(i, ii + 3, jj + 3) = T(i, 9)
                Next
            Next


            ' Released-end members are rotated numerically as tfinalinv times Kinitial times
            ' tfinal. Only the matching diagonal blocks multiply, because the full transform is
            ' block-diagonal.
            If membertype(i) = "Fixed-Pinned" Or membertype(i) = "Pinned-Fixed" Then
                ' A fresh array each time starts at zero, which the += accumulation below relies
                ' on.
                ktemp4 = New Double(12, 12) {}
                For z = 1 To 12
                    For y = 1 To 3
                        For x = 1 To 3
                            ' ktemp4(y, z) sums T entries from y's block against Kinitial rows in
                            ' the same block. The column offset x - 3, x - 6 or x - 9 maps x into
                            ' the compact 1 to 3 range of tfinalinv.
                            ktemp4(y, z) = ktemp4(y, z) + tfinalinv(i, y, x) * Kinitial(i, x, z)
                        Next
                    Next
                    For y = 4 To 6
                        For x = 4 To 6
                            ktemp4(y, z) = ktemp4(y, z) + tfinalinv(i, y, x - 3) * Kinitial(i, x, z)
                        Next
                    Next
                    For y = 7 To 9
                        For x = 7 To 9
                            ktemp4(y, z) = ktemp4(y, z) + tfinalinv(i, y, x - 6) * Kinitial(i, x, z)
                        Next
                    Next
                    For y = 10 To 12
                        For x = 10 To 12
                            ktemp4(y, z) = ktemp4(y, z) + tfinalinv(i, y, x - 9) * Kinitial(i, x, z)
                        Next
                    Next
                Next


                ' Right-multiplies by the transpose block. The result is added onto k(i, y, z)
                ' rather than assigned, so the element's k entries must be zero when this runs.
                For y = 1 To 12
                    For z = 1 To 3
                        For x = 1 To 3
                            k(i, y, z) = k(i, y, z) + ktemp4(y, x) * tfinal(i, x, z)
                        Next
                    Next
                    For z = 4 To 6
                        For x = 4 To 6
                            k(i, y, z) = k(i, y, z) + ktemp4(y, x) * tfinal(i, x, z - 3)
                        Next
                    Next
                    For z = 7 To 9
                        For x = 7 To 9
                            k(i, y, z) = k(i, y, z) + ktemp4(y, x) * tfinal(i, x, z - 6)
                        Next
                    Next
                    For z = 10 To 12
                        For x = 10 To 12
                            k(i, y, z) = k(i, y, z) + ktemp4(y, x) * tfinal(i, x, z - 9)
                        Next
                    Next
                Next

            End If
' Target of the skip for absent elements, placed on the loop's Next so the skip moves on to the
' following element.
skipp:  Next

    End Sub

#End Region
End Class
