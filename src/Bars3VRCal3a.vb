''' <summary>３次元振動応答解析プログラム</summary>
Public Class Bars3VRCal3a

    Private Fw1 As Single
    Private Fw2 As Single
    ''' <summary>
    ''' Blend weight used by CoeffMatrix2 for element kinds 3 and 4. The Load handler sets it to
    ''' 0.001 before any element is processed.
    ''' </summary>
    Private Crate As Single
    ''' <summary>
    ''' Unit vector of each bar, pointing from its first node to its second, filled by CosCalc. Row
    ''' ie holds it, and columns 1 to 3 are the x, y and z components.
    ''' </summary>
    Private CosXBar(,) As Single
    ''' <summary>
    ''' Cross product of CosXBar and CosYBar for each element. TransMatrix uses it as the third row
    ''' of the 3x3 rotation.
    ''' </summary>
    Private CosZBar(,) As Single
    ''' <summary>
    ''' Working element matrix, Nvar by Nvar. Each coefficient routine fills it in local axes and
    ''' then overwrites it with the rotated result.
    ''' </summary>
    Private Em(,) As Single
    ''' <summary>
    ''' Scratch product Em·Trans. It is needed because the second product reads it while Em is being
    ''' overwritten.
    ''' </summary>
    Private Emb(,) As Single
    ''' <summary>
    ''' Bar length per element, computed once in CosCalc and read by both coefficient routines.
    ''' </summary>
    Private RlenBar() As Single
    ''' <summary>
    ''' Accumulator indexed by global equation number, 1 to Nall. Store adds element terms into it,
    ''' and MatrixReduct then compacts it into RMmatrix.
    ''' </summary>
    Private RMmatb() As Single
    ''' <summary>
    ''' Block-diagonal rotation for one element, rebuilt by TransMatrix for every element.
    ''' </summary>
    Private Trans(,) As Single

    ''' <summary>
    ''' Builds the element matrix for Ntype 1 and 2 from Wm = Rou·Area·Rlen and rotates it to global
    ''' axes. For Ntype 1, each direction gets Cm1 = Wm/3 on the diagonal and Cm2 = Wm/6 off it, so
    ''' its four entries add up to Wm: for Wm = 6 that is 2+2+1+1 = 6. Entries not written here keep
    ''' the zeros set by ElemMatrix.
    ''' </summary>
    Private Sub CoeffMatrix(ByVal ie As Integer)
        Dim i, j, k As Integer
        Dim Nm As Integer = NumMat(ie)
        Dim Area As Single = DataMat(Nm, 4)
        Dim Cm1, Cm2, Cm3, Cm4, Cm5, Cm6, Cm7, Cm8, Cm9, Cm10, Wm, Rp2 As Single
        Dim Aiy As Single = DataMat(Nm, 5)
        Dim Aiz As Single = DataMat(Nm, 6)
        Dim Rou As Single = RouMat(Nm)
        Dim Rlen As Single = RlenBar(ie)
        Dim Rlen2 As Single = Rlen * Rlen
        Wm = Rou * Area * Rlen
        Cm1 = Wm / 3
        Cm2 = 0.5 * Cm1
        Dim Sum As Single
        Select Case Ntype
            Case 1
                Em(1, 1) = Cm1
                Em(1, 4) = Cm2
                Em(2, 2) = Cm1
                Em(2, 5) = Cm2
                Em(3, 3) = Cm1
                Em(3, 6) = Cm2
                Em(4, 1) = Cm2
                Em(4, 4) = Cm1
                Em(5, 2) = Cm2
                Em(5, 5) = Cm1
                Em(6, 3) = Cm2
                Em(6, 6) = Cm1
            Case 2
                ' The translational entries of one direction, Em(2,2)+Em(8,8)+2·Em(2,8), give
                ' 26Wm/35 + 9Wm/35 = Wm. With Wm = 35, Cm3 is 13 and Cm5 is 4.5.
                Cm3 = 13 * Wm / 35
                Cm4 = 11 * Wm * Rlen / 210
                Cm5 = 9 * Wm / 70
                Cm6 = 13 * Wm * Rlen / 420
                ' Rp2 is (Aiy+Aiz)/Area, so the torsional terms Cm7 and Cm8 at indices 4 and 10
                ' scale with this ratio. A zero Area makes it non-finite.
                Rp2 = (Aiy + Aiz) / Area
                Cm7 = Wm * Rp2 / 3
                Cm8 = 0.5 * Cm7
                Cm9 = Wm * Rlen2 / 105
                Cm10 = Wm * Rlen2 / 140
                Em(1, 1) = Cm1
                Em(1, 7) = Cm2
                Em(7, 1) = Cm2
                Em(2, 2) = Cm3
                Em(2, 6) = Cm4
                Em(6, 2) = Cm4
                Em(2, 8) = Cm5
                Em(8, 2) = Cm5
                Em(2, 12) = -Cm6
                Em(12, 2) = -Cm6
                Em(3, 3) = Cm3
                Em(3, 5) = -Cm4
                Em(5, 3) = -Cm4
                Em(3, 9) = Cm5
                Em(9, 3) = Cm5
                Em(3, 11) = Cm6
                Em(11, 3) = Cm6
                Em(4, 4) = Cm7
                Em(4, 10) = Cm8
                Em(10, 4) = Cm8
                Em(5, 5) = Cm9
                Em(5, 9) = -Cm6
                Em(9, 5) = -Cm6
                Em(5, 11) = -Cm10
                Em(11, 5) = -Cm10
                Em(6, 6) = Cm9
                Em(6, 8) = Cm6
                Em(8, 6) = Cm6
                Em(6, 12) = -Cm10
                Em(12, 6) = -Cm10
                Em(7, 7) = Cm1
                Em(8, 8) = Cm3
                Em(8, 12) = -Cm4
                Em(12, 8) = -Cm4
                Em(9, 9) = Cm3
                Em(9, 11) = Cm4
                Em(11, 9) = Cm4
                Em(10, 10) = Cm7
                Em(11, 11) = Cm9
                Em(12, 12) = Cm9
        End Select
        ' First half of the rotation: Emb = Em·Trans.
        For i = 1 To Nvar
            For j = 1 To Nvar
                Sum = 0
                For k = 1 To Nvar
                    Sum += Em(i, k) * Trans(k, j)
                Next
                Emb(i, j) = Sum
            Next
        Next
        ' Second half: Em = Transᵀ·Emb, taken by reading Trans(k, i) with the indices swapped. The
        ' result is the element matrix in global axes, which Store reads next.
        For i = 1 To Nvar
            For j = 1 To Nvar
                Sum = 0
                For k = 1 To Nvar
                    Sum += Trans(k, i) * Emb(k, j)
                Next
                Em(i, j) = Sum
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds the element matrix for Ntype 3 and above, with the pattern chosen per element by
    ''' KindElem. The axial entries 1 and 7 are the same for every kind. Kinds 1 and 2 then follow
    ''' the patterns of CoeffMatrix, while kinds 3 and 4 use their own coefficients and are
    ''' afterwards blended with the kind 2 set.
    ''' </summary>
    Private Sub CoeffMatrix2(ByVal ie As Integer)
        Dim i, j, k, Kind, Nm As Integer
        Dim Area, Cm1, Cm2, Cm3, Cm4, Cm5, Cm6, Cm7, Cm8, Cm9, Cm10 As Single
        ' Crt1 and Crate are the two weights of that blend and add up to 1.
        Dim Crt1 As Single = 1.0 - Crate
        Kind = KindElem(ie)
        Nm = NumMat(ie)
        Area = DataMat(Nm, 4)
        Dim Wm, Rp2 As Single
        Dim Aiy As Single = DataMat(Nm, 5)
        Dim Aiz As Single = DataMat(Nm, 6)
        Dim Rou As Single = RouMat(Nm)
        Dim Rlen As Single = RlenBar(ie)
        Dim Rlen2 As Single = Rlen * Rlen
        Wm = Rou * Area * Rlen
        Cm1 = Wm / 3
        Cm2 = 0.5 * Cm1
        Em(1, 1) = Cm1
        Em(1, 7) = Cm2
        Em(7, 1) = Cm2
        Em(7, 7) = Cm1
        Select Case Kind
            Case 1
                Em(2, 2) = Cm1
                Em(2, 8) = Cm2
                Em(3, 3) = Cm1
                Em(3, 9) = Cm2
                Em(8, 2) = Cm2
                Em(8, 8) = Cm1
                Em(9, 3) = Cm2
                Em(9, 9) = Cm1
            Case 2
                Cm3 = 13 * Wm / 35
                Cm4 = 11 * Wm * Rlen / 210
                Cm5 = 9 * Wm / 70
                Cm6 = 13 * Wm * Rlen / 420
                Rp2 = (Aiy + Aiz) / Area
                Cm7 = Wm * Rp2 / 3
                Cm8 = 0.5 * Cm7
                Cm9 = Wm * Rlen2 / 105
                Cm10 = Wm * Rlen2 / 140
                Em(2, 2) = Cm3
                Em(2, 6) = Cm4
                Em(6, 2) = Cm4
                Em(2, 8) = Cm5
                Em(8, 2) = Cm5
                Em(2, 12) = -Cm6
                Em(12, 2) = -Cm6
                Em(3, 3) = Cm3
                Em(3, 5) = -Cm4
                Em(5, 3) = -Cm4
                Em(3, 9) = Cm5
                Em(9, 3) = Cm5
                Em(3, 11) = Cm6
                Em(11, 3) = Cm6
                Em(4, 4) = Cm7
                Em(4, 10) = Cm8
                Em(10, 4) = Cm8
                Em(5, 5) = Cm9
                Em(5, 9) = -Cm6
                Em(9, 5) = -Cm6
                Em(5, 11) = -Cm10
                Em(11, 5) = -Cm10
                Em(6, 6) = Cm9
                Em(6, 8) = Cm6
                Em(8, 6) = Cm6
                Em(6, 12) = -Cm10
                Em(12, 6) = -Cm10
                Em(8, 8) = Cm3
                Em(8, 12) = -Cm4
                Em(12, 8) = -Cm4
                Em(9, 9) = Cm3
                Em(9, 11) = Cm4
                Em(11, 9) = Cm4
                Em(10, 10) = Cm7
                Em(11, 11) = Cm9
                Em(12, 12) = Cm9
            ' Kind 3 couples translation to rotation only at the second node (indices 11 and 12).
            ' One direction still adds up to Wm: Wm/5 + 8Wm/15 + 2·2Wm/15 = 15Wm/15.
            Case 3
                Em(2, 2) = Wm / 5
                Em(2, 8) = 2 * Wm / 15
                Em(2, 12) = -Wm * Rlen / 20
                Em(3, 3) = Em(2, 2)
                Em(3, 9) = Em(2, 8)
                Em(3, 11) = -Em(2, 12)
                Em(8, 8) = 8 * Wm / 15
                Em(8, 12) = -7 * Wm * Rlen / 60
                Em(9, 9) = Em(8, 8)
                Em(9, 11) = -Em(8, 12)
                Em(11, 11) = Wm * Rlen2 / 30
                Em(12, 12) = Em(11, 11)
                Em(8, 2) = Em(2, 8)
                Em(9, 3) = Em(3, 9)
                Em(11, 3) = Em(3, 11)
                Em(11, 9) = Em(9, 11)
                Em(12, 2) = Em(2, 12)
                Em(12, 8) = Em(8, 12)
            ' Kind 4 mirrors kind 3: the heavier translational term and the rotational coupling
            ' sit at the first node (indices 5 and 6).
            Case 4
                Em(2, 2) = 8 * Wm / 15
                Em(2, 6) = 7 * Wm * Rlen / 60
                Em(2, 8) = 2 * Wm / 15
                Em(3, 3) = Em(2, 2)
                Em(3, 5) = -Em(2, 6)
                Em(3, 9) = Em(2, 8)
                Em(5, 5) = Wm * Rlen2 / 30
                Em(5, 9) = -Wm * Rlen / 20
                Em(6, 6) = Em(5, 5)
                Em(6, 8) = -Em(5, 9)
                Em(8, 8) = Wm / 5
                Em(9, 9) = Em(8, 8)
                Em(5, 3) = Em(3, 5)
                Em(6, 2) = Em(2, 6)
                Em(8, 2) = Em(2, 8)
                Em(8, 6) = Em(6, 8)
                Em(9, 3) = Em(3, 9)
                Em(9, 5) = Em(5, 9)
        End Select
        ' For kinds 3 and 4, every entry touched here becomes Crt1·own + Crate·(kind 2 value).
        ' With Crate = 0.001 and Wm = 35, Em(2,2) for kind 3 becomes 0.999·7 + 0.001·13 = 7.006.
        ' Entries that kinds 3 and 4 leave at zero, such as (4,4), (10,10), (4,10), (5,11) and
        ' (6,12), receive only the Crate share.
        If Kind > 2 Then
            Cm3 = 13 * Wm / 35
            Cm4 = 11 * Wm * Rlen / 210
            Cm5 = 9 * Wm / 70
            Cm6 = 13 * Wm * Rlen / 420
            Rp2 = (Aiy + Aiz) / Area
            Cm7 = Wm * Rp2 / 3
            Cm8 = 0.5 * Cm7
            Cm9 = Wm * Rlen2 / 105
            Cm10 = Wm * Rlen2 / 140
            Em(2, 2) = Crt1 * Em(2, 2) + Crate * Cm3
            Em(2, 6) = Crt1 * Em(2, 6) + Crate * Cm4
            Em(6, 2) = Em(2, 6)
            Em(2, 8) = Crt1 * Em(2, 8) + Crate * Cm5
            Em(8, 2) = Em(2, 8)
            Em(2, 12) = Crt1 * Em(2, 12) - Crate * Cm6
            Em(12, 2) = Em(2, 12)
            Em(3, 3) = Crt1 * Em(3, 3) + Crate * Cm3
            Em(3, 5) = Crt1 * Em(3, 5) - Crate * Cm4
            Em(5, 3) = Em(3, 5)
            Em(3, 9) = Crt1 * Em(3, 9) + Crate * Cm5
            Em(9, 3) = Em(3, 9)
            Em(3, 11) = Crt1 * Em(3, 11) + Crate * Cm6
            Em(11, 3) = Em(3, 11)
            Em(4, 4) = Crate * Cm7
            Em(4, 10) = Crate * Cm8
            Em(10, 4) = Em(4, 10)
            Em(5, 5) = Crt1 * Em(5, 5) + Crate * Cm9
            Em(5, 9) = Crt1 * Em(5, 9) - Crate * Cm6
            Em(9, 5) = Em(5, 9)
            Em(5, 11) = -Crate * Cm10
            Em(11, 5) = Em(5, 11)
            Em(6, 6) = Crt1 * Em(6, 6) + Crate * Cm9
            Em(6, 8) = Crt1 * Em(6, 8) + Crate * Cm6
            Em(8, 6) = Em(6, 8)
            Em(6, 12) = -Crate * Cm10
            Em(12, 6) = Em(6, 12)
            Em(8, 8) = Crt1 * Em(8, 8) + Crate * Cm3
            Em(8, 12) = Crt1 * Em(8, 12) - Crate * Cm4
            Em(12, 8) = Em(8, 12)
            Em(9, 9) = Crt1 * Em(9, 9) + Crate * Cm3
            Em(9, 11) = Crt1 * Em(9, 11) + Crate * Cm4
            Em(11, 9) = Em(9, 11)
            Em(10, 10) = Crate * Cm7
            Em(11, 11) = Crt1 * Em(11, 11) + Crate * Cm9
            Em(12, 12) = Crt1 * Em(12, 12) + Crate * Cm9
        End If
        Dim Sum As Single
        ' Same rotation, Transᵀ·Em·Trans, as in CoeffMatrix, with Emb as scratch.
        For i = 1 To Nvar
            For j = 1 To Nvar
                Sum = 0
                For k = 1 To Nvar
                    Sum += Em(i, k) * Trans(k, j)
                Next
                Emb(i, j) = Sum
            Next
        Next
        For i = 1 To Nvar
            For j = 1 To Nvar
                Sum = 0
                For k = 1 To Nvar
                    Sum += Trans(k, i) * Emb(k, j)
                Next
                Em(i, j) = Sum
            Next
        Next
    End Sub

    ''' <summary>
    ''' For every element, takes the vector between its two nodes, stores its length in RlenBar and
    ''' its unit vector in CosXBar. Nodes at (0,0,0) and (3,4,0) give length 5 and cosines 0.6, 0.8
    ''' and 0.
    ''' </summary>
    Private Sub CosCalc()
        Dim ie, i, n1, n2 As Integer
        Dim Sum As Double
        Dim Dv(3) As Double
        For ie = 1 To Nelem
            n1 = NNelem(ie, 1)
            n2 = NNelem(ie, 2)
            Dv(1) = Xdata(n2) - Xdata(n1)
            Dv(2) = Ydata(n2) - Ydata(n1)
            Dv(3) = Zdata(n2) - Zdata(n1)
            Sum = 0
            For i = 1 To 3
                Sum += Dv(i) * Dv(i)
            Next
            RlenBar(ie) = Math.Sqrt(Sum)
            For i = 1 To 3
                CosXBar(ie, i) = Dv(i) / RlenBar(ie)
            Next
            ' CosZBar = CosXBar × CosYBar, written one component at a time. CosYBar is only read
            ' here, so its rows must be filled for every element before InitialSet1 calls this
            ' routine.
            Sum = CosXBar(ie, 2) * CosYBar(ie, 3)
            CosZBar(ie, 1) = Sum - CosXBar(ie, 3) * CosYBar(ie, 2)
            Sum = CosXBar(ie, 3) * CosYBar(ie, 1)
            CosZBar(ie, 2) = Sum - CosXBar(ie, 1) * CosYBar(ie, 3)
            Sum = CosXBar(ie, 1) * CosYBar(ie, 2)
            CosZBar(ie, 3) = Sum - CosXBar(ie, 2) * CosYBar(ie, 1)
        Next
    End Sub

    ''' <summary>要素マトリックスの作成</summary>
    Private Sub ElemMatrix(ByVal ie As Integer)
        ' Builds NPrefer, the map from the element's local positions to global equation numbers.
        ' It then clears Em and Trans and builds the rotation and the matrix. The clearing must
        ' come first, because TransMatrix and the coefficient routines write only selected entries
        ' and rely on the rest being zero.
        Dim i, j, k As Integer
        Dim n As Integer = 0
        Dim m, Nv As Integer
        For k = 1 To 2
            i = NNelem(ie, k)
            If Ntype < 3 Then
                ' Fixed numbering: node i owns Ndim consecutive equations starting after
                ' Ndim·(i-1). With Ndim = 6, node 3 maps to 13 through 18.
                m = Ndim * (i - 1)
                For j = 1 To Ndim
                    n = n + 1
                    m = m + 1
                    NPrefer(n) = m
                Next
            Else
                ' Variable numbering: node i's equations start at LrD(i), and it has NvarPD(i) of
                ' them. Its remaining local slots out of six get 0, which Store skips. For
                ' example, LrD = 7 and Nv = 3 give 7, 8, 9, 0, 0, 0.
                m = LrD(i) - 1
                Nv = NvarPD(i)
                For j = 1 To 6
                    n = n + 1
                    m = m + 1
                    If j > Nv Then
                        NPrefer(n) = 0
                    Else
                        NPrefer(n) = m
                    End If
                Next
            End If
        Next
        For i = 1 To Nvar
            For n = 1 To Nvar
                Em(i, n) = 0
                Trans(i, n) = 0
            Next
        Next
        TransMatrix(ie)
        If Ntype < 3 Then
            CoeffMatrix(ie)
        Else
            CoeffMatrix2(ie)
        End If
    End Sub

    ''' <summary>変数等のセット</summary>
    Private Sub InitialSet1()
        ' Sizes the working arrays from Ntype, Ndim, Npoint and Nelem and computes the bar
        ' geometry. It also fills Nodemb and Kdispmb, so that each global equation records its
        ' node and its direction number within that node. Nvar is 6 for Ntype 1 and 12 otherwise,
        ' matching the matrices built by the coefficient routines.
        If Ntype = 1 Then
            Nvar = 6
        Else
            Nvar = 12
        End If
        Nall = Ndim * Npoint
        ReDim NPrefer(Nvar)
        ReDim Kdispmb(Nall)
        ReDim Nodemb(Nall)
        ReDim KdispMatR(Nall)
        ReDim NodeMatR(Nall)
        ReDim CosXBar(Nelem, 3)
        ReDim CosZBar(Nelem, 3)
        ReDim Trans(Nvar, Nvar)
        ReDim Em(Nvar, Nvar)
        ReDim Emb(Nvar, Nvar)
        ReDim RlenBar(Nelem)
        ReDim RMmatb(Nall)
        ReDim RMmatrix(Nall)
        ' CosCalc writes into RlenBar, CosXBar and CosZBar, so it must run after they are sized.
        CosCalc()
        Dim Kd, Nd, Np, j As Integer
        If Ntype < 3 Then
            ' Fixed numbering uses Ndim equations per node. With Ndim = 6, equation 14 belongs to
            ' node 3, direction 2.
            For Np = 1 To Npoint
                Nd = Ndim * (Np - 1)
                Kd = 0
                For j = 1 To Ndim
                    Nd = Nd + 1
                    Kd = Kd + 1
                    Nodemb(Nd) = Np
                    Kdispmb(Nd) = Kd
                Next
            Next
        Else
            ' LrD(Np) is the first equation of node Np, built as a running total of NvarPD as read
            ' after NvarPDSet. With NvarPD = 6, 3, 6 the starts are 1, 7 and 10, and 15 equations
            ' are used. Entries past the used count keep the zero from ReDim in Nodemb, so
            ' MatrixReduct drops them.
            ReDim LrD(Npoint)
            ReDim NvarPD(Npoint)
            NvarPDSet()
            Nd = 0
            For Np = 1 To Npoint
                Dim Nv As Integer = NvarPD(Np)
                Kd = 0
                LrD(Np) = Nd + 1
                For j = 1 To Nv
                    Nd = Nd + 1
                    Kd = Kd + 1
                    Nodemb(Nd) = Np
                    Kdispmb(Nd) = Kd
                Next
            Next
        End If
    End Sub

    ''' <summary>マトリックスの縮少変形</summary>
    Private Sub MatrixReduct()
        ' Moves every equation whose Nodemb is nonzero to the front of NodeMatR, KdispMatR and
        ' RMmatrix, keeping their order. Norder ends as the number kept. Restrained equations are
        ' zeroed by the Load handler beforehand, so they are removed here along with the unused
        ' ones.
        Norder = Nall
        Dim i As Integer
        Dim n As Integer = 0
        For i = 1 To Nall
            If Nodemb(i) = 0 Then
                Norder = Norder - 1
            Else
                n = n + 1
                NodeMatR(n) = Nodemb(i)
                KdispMatR(n) = Kdispmb(i)
                RMmatrix(n) = RMmatb(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Estimates remaining time by assuming the rate so far continues. If b1 seconds were spent on
    ''' Cdone elements, rmesh more take b1·rmesh/Cdone: 20 s for 10 done and 90 left gives 180 s.
    ''' The text is drawn into PictureBox1 after clearing it to white.
    ''' </summary>
    Private Sub ReqTime(ByVal Cdone As Single, ByVal rmesh As Single, ByVal b1 As Single)
        Dim gr As Graphics = PictureBox1.CreateGraphics()
        Dim Msg As String
        Dim Tim As String = ""
        ' A negative elapsed value is taken as a wrap past midnight and shifted by one day of
        ' 86400 seconds.
        If b1 < 0 Then
            b1 += 86400
        End If
        ' Cdone is never zero here, because the Load handler calls this routine only after at
        ' least ten elements.
        Dim Treq As Single = b1 * rmesh / Cdone
        TimConv(Tim, Treq)
        Msg = "残り " & Tim
        gr.Clear(Color.White)
        Using Fnt As New Font("ＭＳ ゴシック", 9)
            gr.DrawString(Msg, Fnt, Brushes.Black, 1, 1)
        End Using
        gr.Dispose()
    End Sub

    ''' <summary>要素マトリックスの格納</summary>
    Private Sub Store()
        ' Adds only the diagonal of the rotated element matrix into RMmatb, at each position's
        ' global equation. Positions that ElemMatrix mapped to 0 are skipped. Contributions from
        ' elements that share a node add up.
        Dim i, k As Integer
        For i = 1 To Nvar
            k = NPrefer(i)
            If k > 0 Then
                RMmatb(k) = RMmatb(k) + Em(i, i)
            End If
        Next
    End Sub

    ''' <summary>残り時間の時.分.秒表示のための変換</summary>
    Private Sub TimConv(ByRef tima As String, ByVal rsec As Single)
        ' Splits seconds into hours, minutes and whole seconds. For 3725.4, Hh is 1, leaving
        ' 125.4, and Mm is 2. The seconds become CInt(6.4) = 6, giving " 1h 2min 6s", since Str
        ' puts a leading space before non-negative numbers.
        Dim Hh As Single = Int(rsec / 3600)
        rsec = rsec - Hh * 3600
        Dim Mm As Single = Int(rsec / 60)
        rsec = CInt(rsec + 1 - Mm * 60)
        tima = Str(Hh) & "h" & Str(Mm) & "min" & Str(rsec) & "s"
    End Sub

    ''' <summary>経過時間の計算</summary>
    Private Function TimeLap(ByVal date1 As Date, ByVal date2 As Date) As Single
        ' Returns date2 minus date1 in seconds, using the time of day plus milliseconds. If the
        ' calendar dates differ, exactly one day is added, so 23:59:50 to 00:00:10 the next day
        ' gives 20 s.
        Dim T1 As Single
        Dim T2 As Single
        If Date.Compare(date1.Date, date2.Date) <> 0 Then
            T2 = 86400
        End If
        T1 = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        T1 = T1 + 0.001 * date1.Millisecond
        T2 = T2 + 3600 * date2.Hour + 60 * date2.Minute + date2.Second
        T2 = T2 + 0.001 * date2.Millisecond
        Return T2 - T1
    End Function

    ''' <summary>座標変換マトリックスの作成</summary>
    Private Sub TransMatrix(ByVal ie As Integer)
        ' Builds the 3x3 block whose rows are CosXBar, CosYBar and CosZBar for element ie and
        ' copies it down the diagonal of Trans. Ntype 1 gets two copies (6x6), and other types get
        ' four (12x12). The off-diagonal blocks keep the zeros written by ElemMatrix.
        Dim i, j As Integer
        Dim Cv As Single
        Dim Dc(3, 3) As Single
        For i = 1 To 3
            For j = 1 To 3
                Select Case i
                    Case 1
                        Cv = CosXBar(ie, j)
                    Case 2
                        Cv = CosYBar(ie, j)
                    Case 3
                        Cv = CosZBar(ie, j)
                End Select
                Dc(i, j) = Cv
            Next
        Next
        For i = 1 To 3
            For j = 1 To 3
                Cv = Dc(i, j)
                Trans(i, j) = Cv
                Trans(i + 3, j + 3) = Cv
                If Ntype > 1 Then
                    Trans(i + 6, j + 6) = Cv
                    Trans(i + 9, j + 9) = Cv
                End If
            Next
        Next
    End Sub

    ''' <summary>３次元振動応答解析プログラム本体</summary>
    Private Sub Bars3VRCal3a_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs the whole calculation when the form loads: numbering and geometry, element terms
        ' accumulated element by element, restraints, compaction, and an optional hand-off to
        ' AnalDat6. If VCosCalc returns an Ierr greater than 0, nothing is computed and the form
        ' stays open.
        Dim Msg, Fnm, Tims As String
        Dim ib, Icnt, Jcnt, jd, ie, Jst, kk, Ierr, Ndir As Integer
        Dim Pstep, Pval, Rrem, Rdone, Rtotal, Elap As Single
        Dim gr As Graphics = PictureBox1.CreateGraphics()
        ' Shows the form before the long loop so the labels and the progress bar are visible while
        ' it runs.
        MyBase.Show()
        Crate = 0.001
        Fnm = ""
        Tims = ""
        TimCal(0, Tims)
        Label1.Text = "計算実施中！"
        Label2.Text = "しばらくお待ちください。"
        Label3.Text = ""
        Me.Refresh()
        Fw1 = 0
        Fw2 = 100
        Pval = 0
        ' Each element advances the bar by Fw2/Nelem, so it reaches about 100 after the last
        ' element.
        Pstep = Fw2 / Nelem
        Rtotal = Nelem
        VCosCalc(Ierr)
        If Ierr <= 0 Then
            InitialSet1()
            Label3.Text = "質量ﾏﾄﾘｯｸｽと剛性ﾏﾄﾘｯｸｽの計算"
            Icnt = 0
            Application.DoEvents()
            Jcnt = 0
            For ie = 1 To Nelem
                ElemMatrix(ie)
                Store()
                Pval += Pstep
                ProgressBar1.Value = CInt(Pval)
                ' Icnt reaches 9 on elements 10, 20, 30 and so on, so the remaining-time text
                ' refreshes every tenth element. Jcnt reaches 99 on elements 100, 200 and so on,
                ' and there DoEvents lets the window repaint.
                If Icnt = 9 Then
                    Rdone = ie
                    Elap = TimeLap(Timst, Now)
                    Rrem = Rtotal - Rdone
                    ReqTime(Rdone, Rrem, Elap)
                    Icnt = 0
                Else
                    Icnt = Icnt + 1
                End If
                If Jcnt < 99 Then
                    Jcnt = Jcnt + 1
                Else
                    Application.DoEvents()
                    Jcnt = 0
                End If
            Next
            ' Restraints are applied only when Kboundfree is 0. For each restrained node, Jst is
            ' the equation just before its first one, and Ndir is the number of its directions.
            ' Each direction with Jdirect > 0 gets Nodemb set to 0, so this step must run after
            ' the element loop and before MatrixReduct.
            If Kboundfree = 0 Then
                For ib = 1 To Nbound
                    If Ntype < 3 Then
                        Jst = Ndim * (Nrest(ib) - 1)
                        If Ntype = 1 Then
                            Ndir = 3
                        Else
                            Ndir = 6
                        End If
                    Else
                        kk = Nrest(ib)
                        Jst = LrD(kk) - 1
                        Ndir = NvarPD(kk)
                    End If
                    For jd = 1 To Ndir
                        If Jdirect(ib, jd) > 0 Then
                            kk = Jst + jd
                            Nodemb(kk) = 0
                        End If
                    Next
                Next
            End If
            Application.DoEvents()
            MatrixReduct()
            gr.Clear(Color.White)
            TimCal(1, Tims)
            Msg = "END   " & Tims
            Label1.Text = "計算終了！"
            Label2.Text = "ﾏﾄﾘｯｸｽﾃﾞｰﾀを算出しました。"
            Label3.Text = Msg
            Msg = "ﾏﾄﾘｯｸｽﾃﾞｰﾀを振動解析用ファイルに保存しますか？"
            Me.BringToFront()
            ' On Yes, the vibration settings are reset to single-entry values, and Fm becomes the
            ' name from FileName plus "VR.dat". The AnalDat6 form is then opened. The form closes
            ' whether or not the user chose to save.
            If MsgBox(Msg, MsgBoxStyle.YesNo, "ファイル保存") = MsgBoxResult.Yes Then
                KindVEqua = 0
                NPvib = 1
                NLvib = 1
                KAnal = 0
                NvibTime = 1
                ReDim KPvib(1)
                ReDim JLoadVib(1, 6)
                ReDim FLvibTime(1, 1)
                KindLvib = 0
                FileName(Fstruct, Fnm)
                Fm = Fnm & "VR.dat"
                InOut = 1
                Dim Frm As New AnalDat6
                Frm.Show()
            End If
            Close()
        End If
        gr.Dispose()
    End Sub
End Class
