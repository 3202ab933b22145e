' Prepares and feeds the load side of a time-stepping analysis of a bar structure. InitBase must
' run first: it fixes Nvar and Nall and sizes the global and per-element arrays, and for Ntype 3
' and above it builds the node start offsets in Lr. After that, InitialSet1S turns concentrated
' and distributed bar loads into equivalent nodal loads in TfD, and InitialSet2S builds the
' skyline profile (NumEff, Idiag) for the stiffness storage. During stepping, LoadVibNew,
' LoadVibSet and AccelPointSet walk the flagged JLoadVib degrees of freedom in the same
' point-then-component order, so each counter lines up with one column of FLvibTime. ForceOut and
' ForceOut2 write result lines to SwK.
Partial Public Class Bars3VRCal3
    Inherits System.Windows.Forms.Form

    '解析結果の出力モジュール。
    ''' <summary>
    ''' Writes one comma-separated line: c1, ie, ii, zbuf(0), then EForce from jj+1 and the rest of
    ''' zbuf. Ntype 1 takes three EForce values and zbuf(1). Other types take six EForce values and
    ''' zbuf(1..6), so zbuf then needs at least 7 entries. Str puts a leading space before
    ''' non-negative numbers.
    ''' </summary>
    Private Sub ForceOut(ByVal ie As Integer, ByVal ii As Integer, ByVal jj As Integer, ByVal c1 As Single, ByVal zbuf() As Single)
        '部材材端力の書き込み。

        Dim str1, str2 As String
        Dim m, j As Integer

        str2 = Str(c1) + ",  " + Str(ie) + ",  " + Str(ii)

        str2 = str2 & ",  " & Str(zbuf(0))

        For j = 1 To 3
            str2 = str2 & ",  " & Str(EForce(jj + j))
        Next j

        If Ntype = 1 Then
            str2 = str2 & ",  " & Str(zbuf(1))
        Else

            For j = 4 To 6
                str2 = str2 & ",  " & Str(EForce(jj + j))
            Next j

            ' When Ntype is not 1, zbuf(1) follows the six EForce values after a wider gap, so it
            ' visibly starts a second group in the line.
            For j = 1 To 6
                If j = 1 Then
                    str2 = str2 & ",     " & Str(zbuf(j))
                Else
                    str2 = str2 & ",  " & Str(zbuf(j))
                End If
            Next j
        End If

        SwK.WriteLine(str2)
    End Sub
    Private Sub ForceOut2(ByVal ip As Integer, ByVal jj As Integer, ByVal nb As Integer, ByVal c1 As Single)
        '節点力の書き込み。
        Dim str1, str2 As String
        Dim j As Integer
        Dim zbuf As Single

        str2 = Str(c1) + ",  " + Str(ip)

        ' jj is an offset into TfD, so this prints TfD(jj+1) through TfD(jj+nb); if nb is zero,
        ' the line holds only c1 and ip.
        For j = 1 To nb
            zbuf = TfD(jj + j)
            str2 = str2 & ",  " & Str(zbuf)
        Next

        SwK.WriteLine(str2)
    End Sub
    ''' <summary>
    ''' Per-element end values indexed (element, end) with end 1 or 2. HLoadSet and HLoadSet2 write
    ''' them, and InitBase's ReDim sizes them to (Nelem, 2) and clears them.
    ''' </summary>
    Private BarForce(,), BarYShear(,), BarZShear(,), _
            BarYMoment(,), BarZMoment(,) As Single
    Private Sub HLoadSet()
        '部材の分布力についての等価節点力計算。
        '場合により部材パラメータの計算が必要となる。       2008.8.2
        Dim nn, mm, ie, i, j, jj As Integer
        Dim qq, c1, c2, c3, cc As Single
        Dim jb(2) As Integer

        ' Each distributed-load record nn acts on bar KEsurf(nn). Its three components (local y,
        ' local z, axial) are each split between the bar's two end nodes and added into TfD, so
        ' loads from several records on one node accumulate.
        For nn = 1 To Nsurf
            mm = KEsurf(nn)

            For i = 1 To 2
                ie = NNelem(mm, i)

                ' Start of the end node's block in TfD, using its renumbered position Kcomp and a
                ' fixed Ndim entries per node; the +1..+3 entries are translations and +4..+6
                ' rotations.
                jb(i) = Ndim * (Kcomp(ie) - 1)
            Next i

            ' cc is half the total load. With PnormYB = 2 and RlenBar = 3, the total is 6, and
            ' each end gets cc = 3 along the bar's local y direction.
            cc = 0.5 * PnormYB(nn) * RlenBar(mm)

            c1 = cc * CosYBar(mm, 1)
            c2 = cc * CosYBar(mm, 2)
            c3 = cc * CosYBar(mm, 3)

            For i = 1 To 2
                j = jb(i)

                TfD(j + 1) = TfD(j + 1) + c1
                TfD(j + 2) = TfD(j + 2) + c2
                TfD(j + 3) = TfD(j + 3) + c3
            Next i

            BarYShear(mm, 1) = -cc
            BarYShear(mm, 2) = -cc

            If Ntype = 2 Then
                ' Fixed-end moment qq = cc·L/6 = pL²/12. With p = 2 and L = 3, qq = 3·3/6 = 1.5.
                ' It is applied about local z with opposite signs at the two ends.
                qq = cc * RlenBar(mm) / 6#
                c1 = qq * CosZBar(mm, 1)
                c2 = qq * CosZBar(mm, 2)
                c3 = qq * CosZBar(mm, 3)

                For i = 1 To 2
                    j = jb(i)
                    ' The sign flip happens once, before end 2; it reuses c1..c3 in place, so end
                    ' 2 gets exactly the negated end-1 moment.
                    If i = 2 Then
                        c1 = -c1
                        c2 = -c2
                        c3 = -c3
                    End If
                    TfD(j + 4) = TfD(j + 4) + c1
                    TfD(j + 5) = TfD(j + 5) + c2
                    TfD(j + 6) = TfD(j + 6) + c3
                Next i

                BarZMoment(mm, 1) = -qq
                BarZMoment(mm, 2) = qq
            End If

            cc = 0.5 * PnormZB(nn) * RlenBar(mm)
            c1 = cc * CosZBar(mm, 1)
            c2 = cc * CosZBar(mm, 2)
            c3 = cc * CosZBar(mm, 3)

            For i = 1 To 2
                j = jb(i)

                TfD(j + 1) = TfD(j + 1) + c1
                TfD(j + 2) = TfD(j + 2) + c2
                TfD(j + 3) = TfD(j + 3) + c3
            Next i

            BarZShear(mm, 1) = -cc
            BarZShear(mm, 2) = -cc

            If Ntype = 2 Then
                ' For the local z load, the moment about local y carries the opposite sign from
                ' the y-load case above.
                qq = -cc * RlenBar(mm) / 6#
                c1 = qq * CosYBar(mm, 1)
                c2 = qq * CosYBar(mm, 2)
                c3 = qq * CosYBar(mm, 3)

                For i = 1 To 2
                    j = jb(i)
                    If i = 2 Then
                        c1 = -c1
                        c2 = -c2
                        c3 = -c3
                    End If
                    TfD(j + 4) = TfD(j + 4) + c1
                    TfD(j + 5) = TfD(j + 5) + c2
                    TfD(j + 6) = TfD(j + 6) + c3
                Next i

                BarYMoment(mm, 1) = -qq
                BarYMoment(mm, 2) = qq
            End If

            'ここは逆でよい。
            cc = 0.5 * Ptang(nn) * RlenBar(mm)
            ' The axial share uses the bar axis cosines. Both ends get +cc in TfD, while BarForce
            ' stores +cc at end 1 and −cc at end 2.
            c1 = cc * CosXBar(mm, 1)
            c2 = cc * CosXBar(mm, 2)
            c3 = cc * CosXBar(mm, 3)

            For i = 1 To 2
                j = jb(i)

                TfD(j + 1) = TfD(j + 1) + c1
                TfD(j + 2) = TfD(j + 2) + c2
                TfD(j + 3) = TfD(j + 3) + c3
            Next i

            BarForce(mm, 1) = cc
            BarForce(mm, 2) = -cc
        Next nn
    End Sub
    Private Sub HLoadSet2()
        '部材における等価節点力計算。
        'この分布力の正は、第1節点が左、第2節点が右になる。
        Dim i, nn, mm, ie, j, jj As Integer
        Dim qq, c1, c2, c3, cc As Double
        Dim jb(2) As Integer
        Dim Kn(2) As Double

        For nn = 1 To Nsurf
            mm = KEsurf(nn)

            For i = 1 To 2
                ie = NNelem(mm, i)

                ' Block starts come from Lr, built in InitBase, because under Ntype 3 and above
                ' nodes may have different numbers of DOFs.
                jb(i) = Lr(ie) - 1
            Next i

            ' KindElem picks the split. Kind 3: 3/8 at end 1, 5/8 at end 2, with end moment pL²/8.
            ' Kind 4 is the mirror. Otherwise it is an even split with pL²/12. For p = 2 and L = 4
            ' under kind 3: Kn = 3 and 5 (sum 8 = pL), qq = 4.
            Select Case KindElem(mm)
                Case 3 '等分布荷重。
                    Kn(1) = 3.0! * PnormYB(nn) * RlenBar(mm) / 8.0#
                    Kn(2) = 5.0! * PnormYB(nn) * RlenBar(mm) / 8.0#
                    qq = PnormYB(nn) * RlenBar(mm) * RlenBar(mm) / 8.0#
                Case 4
                    Kn(1) = 5.0! * PnormYB(nn) * RlenBar(mm) / 8.0#
                    Kn(2) = 3.0! * PnormYB(nn) * RlenBar(mm) / 8.0#
                    qq = PnormYB(nn) * RlenBar(mm) * RlenBar(mm) / 8.0#
                Case Else
                    Kn(1) = 0.5 * PnormYB(nn) * RlenBar(mm)
                    Kn(2) = Kn(1)
                    qq = Kn(1) * RlenBar(mm) / 6.0#
            End Select

            For i = 1 To 2
                j = jb(i)

                TfD(j + 1) = TfD(j + 1) + Kn(i) * CosYBar(mm, 1)
                TfD(j + 2) = TfD(j + 2) + Kn(i) * CosYBar(mm, 2)
                TfD(j + 3) = TfD(j + 3) + Kn(i) * CosYBar(mm, 3)

                ' An end-1 moment is added only for kinds 2 and 4, and an end-2 moment only for
                ' kinds 2 and 3. Any other kind gets translations only, with no moment at either
                ' end.
                If KindElem(mm) = 2 Or KindElem(mm) = 4 Then
                    If i = 1 Then
                        c1 = qq * CosZBar(mm, 1)
                        c2 = qq * CosZBar(mm, 2)
                        c3 = qq * CosZBar(mm, 3)
                        TfD(j + 4) = TfD(j + 4) + c1
                        TfD(j + 5) = TfD(j + 5) + c2
                        TfD(j + 6) = TfD(j + 6) + c3
                    End If
                End If
                If KindElem(mm) = 2 Or KindElem(mm) = 3 Then
                    If i = 2 Then
                        c1 = -qq * CosZBar(mm, 1)
                        c2 = -qq * CosZBar(mm, 2)
                        c3 = -qq * CosZBar(mm, 3)
                        TfD(j + 4) = TfD(j + 4) + c1
                        TfD(j + 5) = TfD(j + 5) + c2
                        TfD(j + 6) = TfD(j + 6) + c3
                    End If
                End If
            Next i

            ' The recorded shears are the negated end shares. Moments are stored only at the ends
            ' that received one, so the other BarZMoment entries keep their earlier value.
            BarYShear(mm, 1) = -Kn(1)
            BarYShear(mm, 2) = -Kn(2)

            If KindElem(mm) = 2 Or KindElem(mm) = 4 Then
                BarZMoment(mm, 1) = -qq
            End If
            If KindElem(mm) = 2 Or KindElem(mm) = 3 Then
                BarZMoment(mm, 2) = qq
            End If

            ' Same split for the local z load, with qq negated, so its moment about local y
            ' carries the opposite sign from the y-load moment.
            Select Case KindElem(mm)
                Case 3 '等分布荷重。
                    Kn(1) = 3.0! * PnormZB(nn) * RlenBar(mm) / 8.0#
                    Kn(2) = 5.0! * PnormZB(nn) * RlenBar(mm) / 8.0#
                    qq = -PnormZB(nn) * RlenBar(mm) * RlenBar(mm) / 8.0#
                Case 4
                    Kn(1) = 5.0! * PnormZB(nn) * RlenBar(mm) / 8.0#
                    Kn(2) = 3.0! * PnormZB(nn) * RlenBar(mm) / 8.0#
                    qq = -PnormZB(nn) * RlenBar(mm) * RlenBar(mm) / 8.0#
                Case Else
                    Kn(1) = 0.5 * PnormZB(nn) * RlenBar(mm)
                    Kn(2) = Kn(1)
                    qq = -Kn(1) * RlenBar(mm) / 6.0#
            End Select

            For i = 1 To 2
                j = jb(i)

                TfD(j + 1) = TfD(j + 1) + Kn(i) * CosZBar(mm, 1)
                TfD(j + 2) = TfD(j + 2) + Kn(i) * CosZBar(mm, 2)
                TfD(j + 3) = TfD(j + 3) + Kn(i) * CosZBar(mm, 3)

                If KindElem(mm) = 2 Or KindElem(mm) = 4 Then
                    If i = 1 Then
                        c1 = qq * CosYBar(mm, 1)
                        c2 = qq * CosYBar(mm, 2)
                        c3 = qq * CosYBar(mm, 3)
                        TfD(j + 4) = TfD(j + 4) + c1
                        TfD(j + 5) = TfD(j + 5) + c2
                        TfD(j + 6) = TfD(j + 6) + c3
                    End If
                End If
                If KindElem(mm) = 2 Or KindElem(mm) = 3 Then
                    If i = 2 Then
                        c1 = -qq * CosYBar(mm, 1)
                        c2 = -qq * CosYBar(mm, 2)
                        c3 = -qq * CosYBar(mm, 3)
                        TfD(j + 4) = TfD(j + 4) + c1
                        TfD(j + 5) = TfD(j + 5) + c2
                        TfD(j + 6) = TfD(j + 6) + c3
                    End If
                End If
            Next i

            BarZShear(mm, 1) = -Kn(1)
            BarZShear(mm, 2) = -Kn(2)

            If KindElem(mm) = 2 Or KindElem(mm) = 4 Then
                BarYMoment(mm, 1) = -qq
            End If
            If KindElem(mm) = 2 Or KindElem(mm) = 3 Then
                BarYMoment(mm, 2) = qq
            End If

            'ここは逆でよい。
            cc = 0.5 * Ptang(nn) * RlenBar(mm)
            ' The axial load is always split evenly, whatever KindElem is.
            c1 = cc * CosXBar(mm, 1)
            c2 = cc * CosXBar(mm, 2)
            c3 = cc * CosXBar(mm, 3)

            For i = 1 To 2
                j = jb(i)

                TfD(j + 1) = TfD(j + 1) + c1
                TfD(j + 2) = TfD(j + 2) + c2
                TfD(j + 3) = TfD(j + 3) + c3
            Next i

            BarForce(mm, 1) = cc
            BarForce(mm, 2) = -cc
        Next nn
    End Sub
    Private Sub AccelPointSet()
        '加速度計測点の記録上必要な自由度をリストアップ。
        Dim mp, k, m, ie, jj, kjj, ndd As Integer

        ' The ReDim clears KCLvib, which must hold at least as many entries as there are flagged
        ' DOFs whose Lcomp is positive; NLvib sets that size.
        ReDim KCLvib(NLvib)
        jj = 0
        For mp = 1 To NPvib

            If Ntype < 3 Then
                ' Same DOF addressing as the load routines: fixed Ndim blocks below Ntype 3,
                ' otherwise the LrD start and NvarPD count of the point.
                kjj = Ndim * (KPvib(mp) - 1)
                ndd = Ndim
            Else
                m = KPvib(mp)
                kjj = LrD(m) - 1
                ndd = NvarPD(m)
            End If

            For k = 1 To ndd
                If JLoadVib(mp, k) > 0 Then
                    ' Lcomp turns a global DOF into an equation number. Zero or less means the DOF
                    ' is not an equation and is skipped, so jj counts only active ones.
                    ie = Lcomp(kjj + k)
                    If ie > 0 Then
                        jj = jj + 1
                        KCLvib(jj) = ie
                    End If
                End If
            Next k
        Next mp
    End Sub

    Private Sub InitAdjust(ByVal nx As Integer)
        '初期変位・速度の補正。
        Dim i As Integer
        Dim r1, r2 As Single
        ' Blend weight for the previous step. With Accel0 = 1 and Accel2 = 2, the new value is
        ' 0.65·1 + 0.35·2 = 1.35.
        r1 = 0.65
        r2 = 1.0 - r1

        For i = 1 To nx
            If KAccSet(i) = 0 Then
                Accel2(i) = r1 * Accel0(i) + r2 * Accel2(i)
                Disp2(i) = r1 * Disp0(i) + r2 * Disp2(i)
                Vel2(i) = r1 * Vel0(i) + r2 * Vel2(i)
            End If
            ' Every entry is copied back into the *0 arrays, blended or not, so the next call
            ' blends against this step's result.
            Accel0(i) = Accel2(i)
            Disp0(i) = Disp2(i)
            Vel0(i) = Vel2(i)
        Next i
    End Sub
    Private Sub InitBase()
        Dim j, ie, ii, kk As Integer

        '定数セット。
        If Ntype = 1 Then
            ' Element matrix size: two end nodes with 3 or 6 DOFs each.
            Nvar = 6
        Else
            Nvar = 12
        End If
        ' Nall starts as a fixed Ndim per node and is used for these ReDims. For Ntype 3 and above
        ' it is recomputed below from the last node's offset plus its DOF count.
        Nall = Ndim * Npoint
        ReDim TfD(Nall)
        ReDim TfS(Nall)
        ReDim Kdispmb(Nall)
        ReDim Nodemb(Nall)

        ReDim Ek(Nvar, Nvar)
        ReDim Ekb(Nvar, Nvar)
        ReDim Trans(Nvar, Nvar)
        ReDim Em(Nvar, Nvar)
        ReDim Emb(Nvar, Nvar)
        ReDim EForce(Nvar)
        ReDim Efb(Nvar)
        ReDim NPrefer(Nvar)

        ReDim BarForce(Nelem, 2)
        ReDim BarYShear(Nelem, 2)
        ReDim BarZShear(Nelem, 2)
        ReDim BarYMoment(Nelem, 2)
        ReDim BarZMoment(Nelem, 2)

        ReDim Fdirect(Nbound, 6)
        ReDim FdirOut(Nbound, 6)


        ReDim CosXBar(Nelem, 3)
        ReDim CosZBar(Nelem, 3)
        ReDim RlenBar(Nelem)

        If Ntype < 3 Then
            For j = 1 To Npoint

                ' Nodemb maps each global DOF to its node number. With Ndim = 3, node 2 owns DOFs
                ' 4 to 6.
                kk = Ndim * (j - 1)

                For ii = 1 To Ndim
                    kk = kk + 1
                    Nodemb(kk) = j
                Next ii
            Next j
        Else
            ReDim LrD(Npoint)
            ReDim NvarPD(Npoint)
            NvarPDSet()
            ' NvarPDSet must fill LrD and NvarPD before this line. For example, LrD(Npoint) = 10
            ' with NvarPD(Npoint) = 6 gives Nall = 15.
            Nall = LrD(Npoint) - 1 + NvarPD(Npoint)
            ReDim Lr(Npoint)
            Dim jj As Integer
            jj = 0
            ' For each renumbered position j, find the node with Kcomp equal to j and give it the
            ' next free start. With NvarP(1) = 3 and NvarP(2) = 6, the node at position 1 starts
            ' at 1 and the one at position 2 starts at 4.
            For j = 1 To Npoint
                For ii = 1 To Npoint
                    If Kcomp(ii) = j Then
                        Lr(ii) = jj + 1
                        jj = jj + NvarP(j)
                        Exit For
                    End If
                Next ii
            Next j
        End If

        ' RoundPrep2 runs only when KAnal is 0.
        If KAnal = 0 Then
            RoundPrep2(KindTime, NbTime, DTime)
        End If

    End Sub
    ''' <summary>
    ''' Both load builders add into TfD and write the Bar* arrays, so InitBase must have sized and
    ''' cleared those arrays first.
    ''' </summary>
    Private Sub InitialSet1S()
        '外力定数設定。（等価節点力定数の事前設定）
        If Nforce > 0 Then
            If Ntype < 3 Then
                FLoadSet()
            Else
                FLoadSet2()
            End If
        End If

        If Nsurf > 0 Then
            '分布荷重が存在する場合。
            If Ntype < 3 Then
                HLoadSet()
            Else
                HLoadSet2()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two passes over the nodes in renumbered order. The first totals NumEff to size Tk, RKmatb
    ''' and RMmatb. The second gives, for each global DOF, the running index of its diagonal in
    ''' Idiag, with column heights reaching up to the lowest connected node within the band mb.
    ''' </summary>
    Private Sub InitialSet2S(ByVal mb As Integer)

        '等価剛性行列のプロファイルの決定。
        Dim i, ie, ii, jj, j, k, kk, i0, k1, k2, IcS, Jsize, Ncom As Integer
        Dim j2, jn1, jn2, n, nn, kjj As Integer
        Dim kbuf(Npoint), nsum As Integer

        NumEff = 0
        ' Upper half of a node's own Ndim×Ndim diagonal block, which the skyline does not store; 3
        ' for Ndim = 3.
        nsum = Ndim * (Ndim - 1) / 2

        For ii = 1 To Npoint
            i0 = ii - mb + 1
            If i0 < 0 Then
                i0 = 1
            End If
            For nn = i0 To ii
                kbuf(nn) = 0
            Next nn

            ' KRcomp gives the original node at position ii; kbuf marks every connected position
            ' up to and including ii.
            i = KRcomp(ii)

            ' Elements that do not touch node i are skipped through label 55.
            For ie = 1 To Nelem
                IcS = 0
                For j = 1 To 2
                    If NNelem(ie, j) = i Then
                        IcS = 1
                        Exit For
                    End If
                Next j
                If IcS <= 0 Then GoTo 55

                For j = 1 To 2
                    jj = Kcomp(NNelem(ie, j))
                    If jj <= ii Then
                        kbuf(jj) = 1
                    End If
                Next j

55:         Next ie

            ' A spring or damper whose second node is 0 adds no coupling, so only node-to-node
            ' links widen the profile.
            If Nspring > 0 Then
                For nn = 1 To Nspring
                    k1 = KPspring(nn, 1)
                    k2 = KPspring(nn, 2)
                    If k1 = i Then
                        If k2 > 0 Then
                            jj = Kcomp(k2)
                            If jj <= ii Then
                                kbuf(jj) = 1
                            End If
                        End If

                    ElseIf k2 = i Then
                        jj = Kcomp(k1)
                        If jj <= ii Then
                            kbuf(jj) = 1
                        End If
                    End If
                Next nn
            End If

            If Ndamp > 0 Then
                For nn = 1 To Ndamp
                    k1 = KPdamp(nn, 1)
                    k2 = KPdamp(nn, 2)
                    If k1 = i Then
                        If k2 > 0 Then
                            jj = Kcomp(k2)
                            If jj <= ii Then
                                kbuf(jj) = 1
                            End If
                        End If

                    ElseIf k2 = i Then
                        jj = Kcomp(k1)
                        If jj <= ii Then
                            kbuf(jj) = 1
                        End If
                    End If
                Next nn
            End If

            ' The lowest marked position sets the top of the column. Only positions from i0 to ii
            ' are searched, so links farther back than mb are ignored.
            j = 0
            For nn = i0 To ii
                If kbuf(nn) > 0 Then
                    j = nn
                    Exit For
                End If
            Next nn
            ' No marked position means nothing connects the node, and the program ends.
            If j = 0 Then
                MsgBox("対象列が見当たらないエラーが発生しました！", , "計算エラー")
                End
            End If
            If Ntype < 3 Then
                ' k node blocks, less the unstored upper triangle. With Ndim = 3 and j = 3, ii =
                ' 5: 3·9 − 3 = 24, matching 7 + 8 + 9 from the second pass.
                k = ii - j + 1
                NumEff = NumEff + k * Ndim * Ndim - nsum
            Else

                k = 0
                For n = 1 To NvarP(ii)
                    nsum = nsum + 1
                    For nn = j To ii
                        If nn < ii Then
                            k = k + NvarP(nn)
                        Else
                            k = k + n
                        End If
                    Next nn
                Next n


                NumEff = NumEff + k
            End If
        Next ii
        NumEff0 = NumEff

        ' Storage is sized from the first-pass total; NumEff is then rebuilt as a running index.
        ReDim Tk(NumEff)
        ReDim RKmatb(NumEff)
        ReDim RMmatb(NumEff)
        ReDim Idiag(Nall)
        ReDim Idiag0(Nall)
        NumEff = 0
        nsum = 0

        For ii = 1 To Npoint

            i0 = ii - mb + 1
            If i0 < 0 Then
                i0 = 1
            End If
            For nn = i0 To ii
                kbuf(nn) = 0
            Next nn

            i = KRcomp(ii)

            For ie = 1 To Nelem
                IcS = 0
                For j = 1 To 2
                    If NNelem(ie, j) = i Then
                        IcS = 1
                        Exit For
                    End If
                Next j
                If IcS <= 0 Then GoTo 90

                For j = 1 To 2
                    jj = Kcomp(NNelem(ie, j))
                    If jj <= ii Then
                        kbuf(jj) = 1
                    End If
                Next j

90:         Next ie

            If Nspring > 0 Then
                For nn = 1 To Nspring
                    k1 = KPspring(nn, 1)
                    k2 = KPspring(nn, 2)
                    If k1 = i Then
                        If k2 > 0 Then
                            jj = Kcomp(k2)
                            If jj <= ii Then
                                kbuf(jj) = 1
                            End If
                        End If

                    ElseIf k2 = i Then
                        jj = Kcomp(k1)
                        If jj <= ii Then
                            kbuf(jj) = 1
                        End If
                    End If
                Next nn
            End If

            If Ndamp > 0 Then
                For nn = 1 To Ndamp
                    k1 = KPdamp(nn, 1)
                    k2 = KPdamp(nn, 2)
                    If k1 = i Then
                        If k2 > 0 Then
                            jj = Kcomp(k2)
                            If jj <= ii Then
                                kbuf(jj) = 1
                            End If
                        End If

                    ElseIf k2 = i Then
                        jj = Kcomp(k1)
                        If jj <= ii Then
                            kbuf(jj) = 1
                        End If
                    End If
                Next nn
            End If

            j = 0
            For nn = i0 To ii
                If kbuf(nn) > 0 Then
                    j = nn
                    Exit For
                End If
            Next nn


            ' For the n-th DOF of node ii, the column holds all DOFs of nodes j to ii−1, plus the
            ' first n of node ii itself.
            If Ntype < 3 Then
                For n = 1 To Ndim
                    nsum = nsum + 1
                    For nn = j To ii
                        If nn = ii Then
                            Ncom = n
                        Else
                            Ncom = Ndim
                        End If
                        For k = 1 To Ncom
                            NumEff = NumEff + 1
                        Next k
                    Next nn
                    ' Idiag holds the 1-based position of each diagonal entry in Tk; the
                    ' difference between neighbouring entries gives a column's height.
                    Idiag(nsum) = NumEff
                Next n
            Else

                For n = 1 To NvarP(ii)
                    nsum = nsum + 1
                    For nn = j To ii
                        If nn < ii Then
                            NumEff = NumEff + NvarP(nn)
                        Else
                            NumEff = NumEff + n
                        End If
                    Next nn
                    Idiag(nsum) = NumEff
                Next n
            End If

        Next ii

        ' Idiag0 keeps a copy of the profile.
        For kk = 1 To Nall
            Idiag0(kk) = Idiag(kk)
        Next kk
    End Sub
    ''' <summary>
    ''' kh returns 0 when a new row was loaded and 1 when itime has passed NvibTime; itime advances
    ''' only on success.
    ''' </summary>
    Private Sub LoadVibNew(ByRef kh As Integer, ByRef itime As Integer)
        '加振点境界条件の更新。
        Dim mp, k, m, jj, kjj, ndd As Integer
        kh = 0
        If itime <= NvibTime Then
            jj = 0
            For mp = 1 To NPvib
                If Ntype < 3 Then
                    ndd = Ndim

                Else
                    m = KPvib(mp)
                    ndd = NvarPD(m)
                End If
                For k = 1 To ndd

                    ' jj counts flagged DOFs in point-then-component order, which selects the
                    ' matching column of FLvibTime.
                    If JLoadVib(mp, k) > 0 Then
                        jj = jj + 1
                        FLoadVib(mp, k) = FLvibTime(itime, jj)
                    End If
                Next k
            Next mp
            itime = itime + 1
        Else
            kh = 1
        End If

    End Sub
    ''' <summary>
    ''' kh steers the call. 0 interpolates between FLoadVibI and FLoadVib. 1 uses FLoadVib as is,
    ''' then sets kh to −1. A negative kh ends the excitation: it sets kh to −2 and KVibOff to 1 and
    ''' returns.
    ''' </summary>
    Private Sub LoadVibSet(ByRef kh As Integer, ByVal kind As Integer, ByVal istep As Integer, ByVal nstepb As Integer)
        '加振境界条件の補間処理。
        '前ステップと現在ステップとの補間を行う。
        Dim r1, r2, s1 As Single
        Dim mp, j, kjj, ie, jj, m, ndd As Integer


        ' When excitation ends under kind 1, KAccSet is cleared for every order, so InitAdjust
        ' then blends all of them again.
        If kh < 0 Then
            If kind = 1 Then
                '加速度ベース解析の場合、加速度計測点での変位補正防止のため
                For mp = 1 To Norder
                    KAccSet(mp) = 0
                Next mp
            End If
            kh = -2
            KVibOff = 1
            Exit Sub
        ElseIf kh = 0 Then
            ' Fraction through the current interval. With istep = 7 and nstepb = 4, r2 = 0.75 and
            ' r1 = 0.25.
            r1 = istep Mod nstepb
            r2 = r1 / nstepb
            r1 = 1.0 - r2

        End If

        For mp = 1 To NPvib
            If Ntype < 3 Then
                kjj = Ndim * (KPvib(mp) - 1)

                ndd = Ndim
            Else
                m = KPvib(mp)
                kjj = LrD(m) - 1

                ndd = NvarPD(m)
            End If

            For j = 1 To ndd
                If JLoadVib(mp, j) > 0 Then
                    ie = Lcomp(kjj + j)
                    If ie > 0 Then
                        If kh = 0 Then
                            s1 = r1 * FLoadVibI(mp, j) + r2 * FLoadVib(mp, j)
                        Else
                            s1 = FLoadVib(mp, j)
                        End If
                        FLoadVibX(mp, j) = s1
                        ' Kind 0 writes the value as the load in TfD, replacing what was there;
                        ' otherwise it becomes the prescribed acceleration in Accel2. Only DOFs
                        ' with a positive equation number are written.
                        If kind = 0 Then
                            TfD(ie) = s1
                        Else
                            Accel2(ie) = s1
                        End If
                    End If
                End If
            Next j
        Next mp

        ' After the final unblended values have been applied once, the next call takes the
        ' shutdown branch.
        If kh = 1 Then
            kh = -1
        End If
    End Sub

End Class
