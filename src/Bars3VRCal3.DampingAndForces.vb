' Partial form class code that adds viscous damper terms into the skyline damping array Cmatb,
' advances displacements and velocities by the Newmark-beta update, and turns nodal displacements
' into element end forces, stresses and running extremes, plus nodal forces and support reactions.
' Degree-of-freedom numbering comes in two layouts chosen by Ntype: a fixed Ndim slots per node
' when Ntype is below 3, otherwise a variable count per node addressed through Lr, LrD and NvarP.
' Lcomp maps a node-ordered slot to an equation number. ElemMatrix and ElemMatrix2 build the
' NPrefer map and gather Efb from TfD. ForceCalc fills TfD with static-plus-dynamic displacements
' before each element's forces are formed and passed to ForceOut and FMaxMin, while ForceCalc2
' multiplies TfD by the skyline matrix Tk and splits off reactions at restrained directions.
Partial Public Class Bars3VRCal3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds each damper's coefficient times the outer product of its CosD vector into Cmatb. Cmatb
    ''' is addressed as a skyline array in which entry (row r, column c), with r not above c, sits
    ''' at Idiag(c) - c + r, and only that upper triangle is written, which is why k starts at idim.
    ''' A damper whose second node KPdamp(i, 2) is zero is tied to the fixed point in DataDamp(i, 1
    ''' to 3) and contributes only its near-node block.
    ''' </summary>
    Private Sub DampSet()
        Dim i, idim, j, jj, jr, k, ip As Integer
        Dim eN, eD, eT As Single
        Dim NEm() As Single
        Dim NEmr() As Single
        Dim CosD() As Single
        Dim Pdamp() As Single
        Dim Prdamp() As Single
        ReDim NEm(3)
        ReDim NEmr(3)
        ReDim CosD(3)
        ReDim Pdamp(3)
        ReDim Prdamp(3)

        For i = 1 To Ndamp
            jj = KPdamp(i, 1)
            Pdamp(1) = Xdata(jj)
            Pdamp(2) = Ydata(jj)
            Pdamp(3) = Zdata(jj)
            jr = KPdamp(i, 2)
            If jr > 0 Then
                Prdamp(1) = Xdata(jr)
                Prdamp(2) = Ydata(jr)
                Prdamp(3) = Zdata(jr)
            Else
                Prdamp(1) = DataDamp(i, 1)
                Prdamp(2) = DataDamp(i, 2)
                Prdamp(3) = DataDamp(i, 3)
            End If
            ' CosCalc2 fills CosD from the two end points, and the same three components weight
            ' the near block, the far block and the cross terms.
            Call CosCalc2(Pdamp, Prdamp, CosD)
            eD = DataDamp(i, 4)
            ' Finds the node's first slot, which is Ndim slots per node for Ntype below 3 and the
            ' LrD offset otherwise; Lcomp then turns each slot into an equation number.
            If Ntype < 3 Then
                j = Ndim * (jj - 1)
            Else
                j = LrD(jj) - 1
            End If

            For idim = 1 To 3
                NEm(idim) = Lcomp(j + idim)
            Next
            For idim = 1 To 3
                ' From here jj is reused as a row equation number, since the near node number is
                ' no longer needed and jr still holds the far node. Slots whose equation number is
                ' not positive get no term.
                jj = NEm(idim)
                If jj > 0 Then
                    eN = CosD(idim) * eD
                    For k = idim To 3
                        j = NEm(k)
                        If j > 0 Then              '6/18/18
                            ' Example: Idiag(j) = 40, j = 12 and row jj = 10 put the term at 38,
                            ' two above the diagonal of column 12; the value added is
                            ' eD*CosD(idim)*CosD(k).
                            ip = Idiag(j) - j + jj
                            Cmatb(ip) = Cmatb(ip) + eN * CosD(k)
                        End If
                    Next
                End If
            Next
            ' The far end receives the same upper-triangle block, built from its own equation
            ' numbers in NEmr.
            If jr > 0 Then
                If Ntype < 3 Then
                    j = Ndim * (jr - 1)
                Else
                    j = LrD(jr) - 1
                End If

                For idim = 1 To 3
                    NEmr(idim) = Lcomp(j + idim)
                Next
                For idim = 1 To 3
                    jj = NEmr(idim)

                    If jj > 0 Then
                        eN = CosD(idim) * eD
                        For k = idim To 3
                            j = NEmr(k)
                            If j > 0 Then
                                ip = Idiag(j) - j + jj
                                Cmatb(ip) = Cmatb(ip) + eN * CosD(k)
                            End If
                        Next
                        ' The cross terms between the two ends are subtracted, giving the block
                        ' pattern [C, -C; -C, C] of a two-node damper. All nine pairs are taken,
                        ' because each far-near pair is an entry of its own.
                        For k = 1 To 3
                            j = NEm(k)
                            If j > 0 Then
                                eT = eN * CosD(k)
                                ' A cross pair may fall on either side of the diagonal, so the
                                ' larger equation number is taken as the column to stay inside the
                                ' upper-triangle storage.
                                If j > jj Then
                                    ip = Idiag(j) - j + jj
                                Else
                                    ip = Idiag(jj) - jj + j
                                End If
                                Cmatb(ip) = Cmatb(ip) - eT
                            End If
                        Next
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes every nonzero stored entry of Tk, row by row, to a file under DirOpen, reading
    ''' columns i to i+mh-1 clipped at nx, and then halts. Idiag must hold cumulative column ends
    ''' including an Idiag(0) entry, because column k's stored height is tested against Idiag(k -
    ''' 1).
    ''' </summary>
    Private Sub Debug1(ByVal mh As Integer, ByVal nx As Integer)
        Dim file1 As String
        Dim filename1 As String
        Dim nf1 As Integer

        Dim i, k, mh1, mj1, itime As Integer
        Dim T1 As Single

        nf1 = FreeFile()
        filename1 = DirOpen & "\" & "Bars3VRCal3debug1.dat"
        FileOpen(nf1, filename1, OpenMode.Output)

        file1 = "＜＜剛性マトリックスデータ＞＞"
        WriteLine(nf1, file1)
        For i = 1 To nx
            file1 = "行" & Str(i)
            WriteLine(nf1, file1)
            mh1 = i + mh - 1   'LL設定テストのために暫定的に戻し 3/3/13
            ' Example: mh = 3, nx = 10 and i = 9 give 11, which is clipped to 10, so only columns
            ' 9 and 10 are read.
            If mh1 > nx Then
                mh1 = nx
            End If
            itime = 0
            For k = i To mh1
                ' This is the skyline address of (i, k), and it is stored only if it lies past the
                ' end of column k-1. Example: Idiag(5) = 15 and i = 3 give 13, which is kept when
                ' Idiag(4) is below 13.
                mj1 = Idiag(k) - (k - i)
                If mj1 > Idiag(k - 1) Then

                    T1 = Tk(mj1)
                    If T1 <> 0 Then
                        ' Column and value pairs are joined five to a line, with itime counting
                        ' the pairs already on the line; any partial line is flushed after the
                        ' row.
                        If itime = 0 Then
                            file1 = Str(k) & ",  " & Str(T1)
                        Else
                            file1 = file1 & ",    " & Str(k) & ",  " & Str(T1)
                        End If
                        If itime = 4 Then
                            PrintLine(nf1, file1)
                            itime = 0
                        Else
                            itime = itime + 1
                        End If
                    End If
                End If
            Next
            If itime > 0 Then
                PrintLine(nf1, file1)
            End If
        Next
        FileClose(nf1)
        ' Stop breaks into the debugger once the dump file is closed.
        Stop
    End Sub
    ''' <summary>
    ''' Writes one line per node to a file under DirOpen: TimeNew, the node number, then Ndim
    ''' displacements, velocities and accelerations looked up through Lcomp, and then stops. Slots
    ''' are taken as Ndim*(node-1)+k, the fixed layout, whatever Ntype is.
    ''' </summary>
    Private Sub Debug3()
        Dim file2 As String
        Dim filename2 As String
        Dim i, k, ntime, mj1 As Integer
        Dim nf2 As Integer

        nf2 = FreeFile()
        filename2 = DirOpen & "\" & "BarsVRCal3debug3.dat"
        FileOpen(nf2, filename2, OpenMode.Output)

        file2 = "＜＜動的な変位、速度、加速度のデータ＞＞"
        WriteLine(nf2, file2)
        file2 = "時間、節点番号、各変位、各速度、各加速度"
        WriteLine(nf2, file2)

        For i = 1 To Npoint
            file2 = Str(TimeNew) & ",  " & Str(i)
            ntime = Ndim * (i - 1)
            For k = 1 To Ndim
                mj1 = ntime + k
                file2 = file2 & ",  " & Str(Disp2(Lcomp(mj1)))
            Next
            For k = 1 To Ndim
                mj1 = ntime + k
                file2 = file2 & ",  " & Str(Vel2(Lcomp(mj1)))
            Next
            For k = 1 To Ndim
                mj1 = ntime + k
                file2 = file2 & ",  " & Str(Accel2(Lcomp(mj1)))
            Next
            PrintLine(nf2, file2)
        Next
        FileClose(nf2)
        Stop
    End Sub

    ''' <summary>
    ''' Velocity uses the trapezoid of the old and new accelerations, and displacement uses the beta
    ''' weighting, so Accel2 must already hold the new step's accelerations before this runs.
    ''' Example: DTime = 0.01 and Beta = 0.25 give b = d = 0.000025.
    ''' </summary>
    Private Sub DispCalc()
        '**********************************************
        ' Newmark-beta method
        '**********************************************
        Dim m As Integer
        Dim b As Double
        Dim d, dm As Double

        b = 0.5 * DTime
        For m = 1 To Norder
            Vel2(m) = Vel1(m) + b * (Accel1(m) + Accel2(m))
        Next
        b = (0.5 - Beta) * DTime * DTime
        d = Beta * DTime * DTime
        For m = 1 To Norder
            ' Equations with a nonzero KDispSet keep whatever Disp2 already holds, so their
            ' displacements are not replaced, though their velocity is still updated above.
            If (KDispSet(m) = 0) Then
                dm = Disp1(m) + DTime * Vel1(m)
                Disp2(m) = dm + b * Accel1(m) + d * Accel2(m)
            End If
        Next
    End Sub
    ''' <summary>
    ''' DeltaMax only grows: it keeps the largest absolute Disp2 over equations with KcheckP equal
    ''' to 0 across all calls, and nothing here resets it.
    ''' </summary>
    Private Sub DispCheck()
        '***************************************
        'Buckling check
        '***************************************
        Dim i As Integer
        Dim dxa As Single
        Dim Del1 As Single

        Del1 = 0
        For i = 1 To Norder
            If KcheckP(i) = 0 Then
                dxa = System.Math.Abs(Disp2(i))
                If dxa > Del1 Then
                    Del1 = dxa
                End If
            End If
        Next
        If Del1 > DeltaMax Then
            DeltaMax = Del1
        End If

    End Sub


    ''' <summary>
    ''' Builds NPrefer, the map from the element's local slots to TfD positions for its two end
    ''' nodes, and when istage is above 0 gathers the matching TfD values into Efb in the same
    ''' order. In the variable layout each node gets six local slots, and those beyond its NvarP
    ''' count map to 0 with Efb set to 0. Ek, Em and Trans are zeroed over Nvar before TransMatrix
    ''' and the coefficient routine fill them.
    ''' </summary>
    Private Sub ElemMatrix(ByVal ie As Integer, ByVal istage As Integer)
        Dim ei As Integer
        Dim i, j, k, m, mh1 As Integer

        mh1 = 0
        For i = 1 To 2
            j = NNelem(ie, i)
            If Ntype < 3 Then
                k = Ndim * (Kcomp(j) - 1)
                For m = 1 To Ndim
                    mh1 = mh1 + 1
                    k = k + 1
                    NPrefer(mh1) = k
                    If istage > 0 Then
                        Efb(mh1) = TfD(k)
                    End If
                Next
            Else
                k = Lr(j) - 1
                ei = NvarP(Kcomp(j))
                For m = 1 To 6
                    mh1 = mh1 + 1
                    k = k + 1
                    If m > ei Then
                        NPrefer(mh1) = 0
                    Else
                        NPrefer(mh1) = k
                    End If
                    If istage > 0 Then
                        If m > ei Then
                            Efb(mh1) = 0
                        Else
                            Efb(mh1) = TfD(k)
                        End If
                    End If
                Next
            End If
        Next

        For i = 1 To Nvar
            For m = 1 To Nvar
                Ek(i, m) = 0
                Em(i, m) = 0
                Trans(i, m) = 0
            Next
        Next

        Call TransMatrix(ie)
        If Ntype < 3 Then
            Call CoeffMatrix(istage, ie)
        Else
            Call CoeffMatrixSK(istage, ie)
        End If
    End Sub

    ''' <summary>
    ''' Does the same map and gather as ElemMatrix, but leaves Em as it stands and calls the second
    ''' pair of coefficient routines. With istage 0, as ForceCalc2 passes, Efb is not touched.
    ''' </summary>
    Private Sub ElemMatrix2(ByVal ie As Integer, ByVal istage As Integer)
        Dim ei As Integer
        Dim i, j, k, m, mh1 As Integer

        mh1 = 0
        For i = 1 To 2
            j = NNelem(ie, i)
            If Ntype < 3 Then
                k = Ndim * (Kcomp(j) - 1)
                For m = 1 To Ndim
                    mh1 = mh1 + 1
                    k = k + 1
                    NPrefer(mh1) = k
                    If istage > 0 Then
                        Efb(mh1) = TfD(k)
                    End If
                Next
            Else
                k = Lr(j) - 1
                ei = NvarP(Kcomp(j))
                For m = 1 To 6
                    mh1 = mh1 + 1
                    k = k + 1
                    NPrefer(mh1) = k
                    If m > ei Then
                        NPrefer(mh1) = 0
                    Else
                        NPrefer(mh1) = k
                    End If
                    If istage > 0 Then
                        If m > ei Then
                            Efb(mh1) = 0
                        Else
                            Efb(mh1) = TfD(k)
                        End If
                    End If
                Next
            End If
        Next

        For i = 1 To Nvar
            For m = 1 To Nvar
                Ek(i, m) = 0
                Trans(i, m) = 0
            Next
        Next

        Call TransMatrix(ie)

        If Ntype < 3 Then
            Call CoeffMatrix2(istage, ie)
        Else
            Call CoeffMatrix2SK(istage, ie)
        End If
    End Sub

    ''' <summary>
    ''' Copies each load's Ndim components into TfD at the node's fixed-layout slots. TfD is
    ''' assigned rather than added to, so a later load entry on the same node replaces an earlier
    ''' one, and the slots of unloaded nodes keep their prior value.
    ''' </summary>
    Private Sub FLoadSet()
        Dim nr, n, nd As Integer

        For n = 1 To Nforce
            nd = Ndim * (Kcomp(KPforce(n)) - 1)
            For nr = 1 To Ndim
                nd = nd + 1
                TfD(nd) = Force(n, nr)
            Next
        Next
    End Sub
    ''' <summary>
    ''' In the variable layout the node's block starts at Lr, and each load supplies
    ''' NvarP(Kcomp(node)) components.
    ''' </summary>
    Private Sub FLoadSet2()
        Dim nr, n, nd As Integer

        For n = 1 To Nforce
            nd = Lr(KPforce(n)) - 1
            For nr = 1 To NvarP(Kcomp(KPforce(n)))
                nd = nd + 1
                TfD(nd) = Force(n, nr)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Tracks the extreme value of each output channel together with the element ie, node ii and
    ''' time or angle c1 where it occurred. When ic is 0, every extreme is seeded from this call
    ''' with element 1 and time 0 recorded, and ic is set to 1 through ByRef so that later calls
    ''' compare instead. EForce(jj + 1) onward supplies end forces, and zbuf supplies the stresses
    ''' from ForceCalc.
    ''' </summary>
    Private Sub FMaxMin(ByRef ic As Integer, ByVal ie As Integer, _
         ByVal ii As Integer, ByVal jj As Integer, _
         ByVal c1 As Single, ByVal zbuf() As Single)
        Dim i As Integer
        Dim Y As Single

        If ic = 0 Then
            ' Ntype 1 uses channels 0 to 4: zbuf(0), three EForce values, and then zbuf(1), whose
            ' maximum alone is tracked.
            If (Ntype = 1) Then
                For i = 0 To 4
                    Select Case i
                        Case 0
                            Y = zbuf(0)
                        Case 4
                            Y = zbuf(1)
                        Case Else
                            Y = EForce(jj + i)
                    End Select
                    If i < 4 Then
                        KEfmax(i) = 1
                        KEfmin(i) = 1
                        KPfmax(i) = ii
                        KPfmin(i) = ii
                        Zfmax(i) = Y
                        Zfmin(i) = Y
                        Tfmax(i) = 0
                        Tfmin(i) = 0
                    Else
                        KEfmax(4) = 1
                        KPfmax(4) = ii
                        Zfmax(4) = Y
                        Tfmax(4) = 0
                    End If
                Next
            Else
                ' Other types map 13 inputs onto slots 0 to 10. Slots 0 to 6 keep both extremes;
                ' zbuf(1) and zbuf(2) feed the maximum and minimum of slot 7, zbuf(3) and zbuf(4)
                ' feed those of slot 8, and zbuf(5) and zbuf(6) feed only the maxima of slots 9
                ' and 10.
                For i = 0 To 12
                    Select Case i
                        Case 0
                            Y = zbuf(0)
                        Case 1 To 6
                            Y = EForce(jj + i)
                        Case Else
                            Y = zbuf(i - 6)
                    End Select
                    If i < 7 Then
                        KEfmax(i) = 1
                        KEfmin(i) = 1
                        KPfmax(i) = ii
                        KPfmin(i) = ii
                        Zfmax(i) = Y
                        Zfmin(i) = Y
                        Tfmax(i) = 0
                        Tfmin(i) = 0
                    Else
                        Select Case i
                            Case 7
                                KEfmax(7) = 1
                                KPfmax(7) = ii
                                Zfmax(7) = Y
                                Tfmax(7) = 0
                            Case 8
                                KEfmin(7) = 1
                                KPfmin(7) = ii
                                Zfmin(7) = Y
                                Tfmin(7) = 0
                            Case 9
                                KEfmax(8) = 1
                                KPfmax(8) = ii
                                Zfmax(8) = Y
                                Tfmax(8) = 0
                            Case 10
                                KEfmin(8) = 1
                                KPfmin(8) = ii
                                Zfmin(8) = Y
                                Tfmin(8) = 0
                            Case Else
                                ' Inputs i = 11 and 12 land in slots 9 and 10.
                                KEfmax(i - 2) = 1
                                KPfmax(i - 2) = ii
                                Zfmax(i - 2) = Y
                                Tfmax(i - 2) = 0
                        End Select
                    End If
                Next
            End If
            ic = 1
            Exit Sub
        End If
        If (Ntype = 1) Then
            For i = 0 To 4
                Select Case i
                    Case 0
                        Y = zbuf(0)
                    Case 4
                        Y = zbuf(1)
                    Case Else
                        Y = EForce(jj + i)
                End Select
                If i < 4 Then
                    ' Seeding made the minimum equal the maximum, so ElseIf is enough: a value
                    ' cannot be below the minimum and above the maximum at once.
                    If (Y < Zfmin(i)) Then
                        KEfmin(i) = ie
                        KPfmin(i) = ii
                        Zfmin(i) = Y
                        Tfmin(i) = c1
                    ElseIf (Y > Zfmax(i)) Then
                        KEfmax(i) = ie
                        KPfmax(i) = ii
                        Zfmax(i) = Y
                        Tfmax(i) = c1
                    End If
                Else
                    If (Y > Zfmax(i)) Then
                        KEfmax(i) = ie
                        KPfmax(i) = ii
                        Zfmax(i) = Y
                        Tfmax(i) = c1
                    End If
                End If
            Next
        Else
            For i = 0 To 12
                Select Case i
                    Case 0
                        Y = zbuf(0)
                    Case 1 To 6
                        Y = EForce(jj + i)
                    Case Else
                        Y = zbuf(i - 6)
                End Select
                If i < 7 Then
                    If (Y < Zfmin(i)) Then
                        KEfmin(i) = ie
                        KPfmin(i) = ii
                        Zfmin(i) = Y
                        Tfmin(i) = c1
                    ElseIf (Y > Zfmax(i)) Then
                        KEfmax(i) = ie
                        KPfmax(i) = ii
                        Zfmax(i) = Y
                        Tfmax(i) = c1
                    End If
                Else
                    Select Case i
                        Case 7
                            If (Y > Zfmax(7)) Then
                                KEfmax(7) = ie
                                KPfmax(7) = ii
                                Zfmax(7) = Y
                                Tfmax(7) = c1
                            End If
                        Case 8
                            If (Y < Zfmin(7)) Then
                                KEfmin(7) = ie
                                KPfmin(7) = ii
                                Zfmin(7) = Y
                                Tfmin(7) = c1
                            End If
                        Case 9
                            If (Y > Zfmax(8)) Then
                                KEfmax(8) = ie
                                KPfmax(8) = ii
                                Zfmax(8) = Y
                                Tfmax(8) = c1
                            End If
                        Case 10
                            If (Y < Zfmin(8)) Then
                                KEfmin(8) = ie
                                KPfmin(8) = ii
                                Zfmin(8) = Y
                                Tfmin(8) = c1
                            End If
                        Case Else
                            If (Y > Zfmax(i - 2)) Then
                                KEfmax(i - 2) = ie
                                KPfmax(i - 2) = ii
                                Zfmax(i - 2) = Y
                                Tfmax(i - 2) = c1
                            End If
                    End Select
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' For each element end, forms end forces from total displacements, converts them to stresses,
    ''' writes them through ForceOut and updates extremes through FMaxMin. TfD is cleared and
    ''' rebuilt in the Kcomp or Lr layout that ElemMatrix2 reads through NPrefer, so the steps must
    ''' run in the order clear, fill, then element loop.
    ''' </summary>
    Private Sub ForceCalc(ByVal istep As Integer)
        '*****************************************************************
        ' Newmark-beta (4/15/13)
        '*****************************************************************
        Dim fn1, fm1 As String
        Dim i, j, j0, k, j1, k1, m, mh1, mh2, n, istage As Integer
        Dim h, h1, Theta As Double
        Dim sdiskx, sdisky, sdiskz, sdiskxy, xyal, sfactz As Double
        Dim sshden, sminus As Integer
        Dim ZEB(6), ZEF(6) As Single


        fn1 = ""
        For i = 1 To Nall
            TfD(i) = 0
        Next
        If KAnal = 0 Then
            fm1 = "時間、"
            Theta = TimeNew
        Else
            ' Cyclic runs report an angle instead of a time; for example, istep = 5 with NdivCyc =
            ' 36 gives 50.
            Theta = 360 * istep / NdivCyc
            fm1 = "角度、"
        End If

        If Ntype = 1 Then
            fn1 = fm1 & "要素No.、節点No.、σf、軸力、ＦyB、ＦzB、τA"
        Else
            fn1 = fm1 & "要素No.、節点No.、σf、軸力、ＦyB、ＦzB、ＭxB、ＭyB，ＭzB"
            fn1 = fn1 & "、     σbU、σbL、σAU、σAL、τA、τp"
        End If
        SwK.WriteLine("----------------------------------------------")
        SwK.WriteLine("＊＊ 応力・軸力等の出力 ＊＊")
        SwK.WriteLine(fn1)

        For j = 1 To Npoint
            If Ntype < 3 Then
                k = Ndim * (j - 1)
                mh1 = Ndim * (Kcomp(j) - 1)
                mh2 = Ndim
            Else
                k = LrD(j) - 1
                mh1 = Lr(j) - 1
                mh2 = NvarPD(j)
            End If
            For m = 1 To mh2
                j0 = k + m
                j1 = mh1 + m
                ' Total displacement is the TfS entry plus the dynamic Disp2 of that slot's
                ' equation. j0 follows node order, while j1 follows the Kcomp or Lr order.
                TfD(j1) = TfS(j0) + Disp2(Lcomp(j0))
            Next
        Next

        istage = 1
        ' sminus is passed ByRef to FMaxMin, so at time zero the first element end seeds the
        ' extremes and every later call compares.
        If TimeNew = 0 Then
            sminus = 0
        Else
            sminus = 1
        End If
        If Ntype = 1 Then
            mh2 = 6
            mh1 = 3
        Else
            mh2 = 12
            mh1 = 6
        End If

        For n = 1 To Nelem
            ' istage 1 makes ElemMatrix2 gather Efb from TfD, and EForce is then Ekb times Efb
            ' over Nvar.
            Call ElemMatrix2(n, istage)
            For j = 1 To Nvar
                Dim sumE As Double = 0
                For m = 1 To Nvar
                    sumE += Ekb(j, m) * Efb(m)
                Next
                EForce(j) = sumE
            Next

            k1 = NumMat(n)
            ' DataMat column 4 is the divisor both for the axial force, giving ZEF(0), and for the
            ' shear resultant below.
            h1 = DataMat(k1, 4)

            For j = 1 To 2
                j1 = NNelem(n, j)
                ' k is the offset of end j in EForce, taking Ndim components per end.
                k = Ndim * (j - 1)
                For m = 1 To mh1
                    ZEB(m) = EForce(k + m)
                Next

                ' The axial component at end 1 is sign-flipped before BarForce is added; the
                ' BarYShear and BarZShear values for that end are added to the two shears.
                If (j = 1) Then
                    ZEB(1) = -ZEB(1)
                End If
                EForce(k + 1) = ZEB(1) + BarForce(n, j)
                EForce(k + 2) = ZEB(2) + BarYShear(n, j)
                EForce(k + 3) = ZEB(3) + BarZShear(n, j)

                ZEF(0) = EForce(k + 1) / h1

                ' Bending stresses are computed for every Ntype 2 element and for Ntype 3 elements
                ' whose KindElem exceeds 1. Other Ntype 3 elements report the axial stress in
                ' ZEF(3) and ZEF(4) with the other stress slots zero, while Ntype 1 leaves those
                ' slots as they stand.
                sshden = 0
                If Ntype = 2 Then
                    sshden = 1
                ElseIf Ntype = 3 Then
                    If KindElem(n) > 1 Then
                        sshden = 1
                    End If
                End If

                If sshden = 0 Then
                    If Ntype = 3 Then
                        For m = 1 To 6
                            ZEF(m) = 0
                        Next
                        ZEF(3) = ZEF(0)
                        ZEF(4) = ZEF(0)
                    End If
                Else
                    EForce(k + 4) = ZEB(4)
                    EForce(k + 5) = ZEB(5) + BarYMoment(n, j)
                    EForce(k + 6) = ZEB(6) + BarZMoment(n, j)

                    ' The two moments divided by DataMat columns 8 to 11 give four stress terms.
                    ' Their four sums are the candidates, and both ZEF(1) and ZEF(2) start from
                    ' the first sum before the largest is kept in ZEF(1) and the smallest in
                    ' ZEF(2).
                    xyal = -EForce(k + 5) / DataMat(k1, 8)
                    sfactz = EForce(k + 5) / DataMat(k1, 9)
                    sdiskxy = -EForce(k + 6) / DataMat(k1, 10)
                    sdiskz = EForce(k + 6) / DataMat(k1, 11)
                    ZEF(1) = xyal + sdiskxy
                    ZEF(2) = ZEF(1)
                    ZEF(3) = xyal + sdiskz
                    ZEF(4) = sfactz + sdiskxy
                    ZEF(5) = sfactz + sdiskz

                    For m = 3 To 5
                        If (ZEF(m) > ZEF(1)) Then
                            ZEF(1) = ZEF(m)
                        ElseIf (ZEF(m) < ZEF(2)) Then
                            ZEF(2) = ZEF(m)
                        End If
                    Next

                    ' ZEF(3) and ZEF(4) become the extreme bending stresses plus the axial stress,
                    ' and ZEF(6) becomes the absolute fourth end component over DataMat column 14.
                    ZEF(3) = ZEF(1) + ZEF(0)
                    ZEF(4) = ZEF(2) + ZEF(0)
                    ZEF(6) = System.Math.Abs(EForce(k + 4)) / DataMat(k1, 14)

                End If

                sdiskx = System.Math.Abs(EForce(k + 2))
                sdisky = System.Math.Abs(EForce(k + 3))
                ' The resultant of the two shear magnitudes is scaled by h, the average of DataMat
                ' columns 12 and 13 weighted by those magnitudes, and then divided by column 4.
                ' Example: shears of 3 and 4 give a resultant of 5 and h = (3*c12 + 4*c13)/7. Zero
                ' shear sets h to 0 and so avoids dividing by zero.
                sdiskz = System.Math.Sqrt(sdiskx * sdiskx + sdisky * sdisky)
                sdiskxy = sdiskx + sdisky
                If sdiskxy = 0 Then
                    h = 0
                Else
                    h = (sdiskx * DataMat(k1, 12) + sdisky * DataMat(k1, 13)) / sdiskxy
                End If
                ' This overwrites ZEF(1) for Ntype 1, and for other types overwrites ZEF(5), which
                ' is no longer needed once the min-max loop is done.
                If (Ntype = 1) Then
                    ZEF(1) = h * sdiskz / h1
                Else
                    ZEF(5) = h * sdiskz / h1
                End If

                ForceOut(n, j1, k, Theta, ZEF)
                ' Passing k as jj lets FMaxMin read EForce(k + 1) onward, which are the forces of
                ' this end.
                FMaxMin(sminus, n, j1, k, Theta, ZEF)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Computes nodal forces as the matrix in Tk times TfD, with mb bounding the band read on each
    ''' side of the diagonal. Restrained directions are then replaced by their Fdirect values while
    ''' the difference is kept in FdirOut as the reaction, and all nodal forces are written,
    ''' followed by the reactions.
    ''' </summary>
    Private Sub ForceCalc2(ByVal istep As Integer, ByVal mb As Integer)
        '*****************************************************************
        ' Choleski解析用 (4/15/13)
        '*****************************************************************


        Dim fn1, fm1 As String


        Dim i, j, k, m, mh1, mh2 As Integer
        Dim Theta As Single
        Dim ZEP As Single
        Dim iw As Integer
        Dim ZF(), ZF0 As Single
        ReDim ZF(Nall)
        If KAnal = 0 Then
            fm1 = "時間、"
            Theta = TimeNew
        Else
            Theta = CSng(360 * istep / NdivCyc)
            fm1 = "角度、"

        End If
        For i = 1 To NumEff0
            Tk(i) = 0
        Next

        ' istage 0 builds each element matrix without gathering Efb, and Store runs after each
        ' element. The product below reads Tk as symmetric skyline storage through Idiag0.
        i = 0
        For j = 1 To Nelem
            Call ElemMatrix2(j, i)
            Call Store()
        Next

        For i = 1 To Nall
            ZF0 = 0
            j = mb
            ' The upper part of row i covers columns i to i+mb-1, clipped at Nall. Example: mb =
            ' 3, Nall = 10 and i = 9 read columns 9 and 10.
            If (i + mb - 1) > Nall Then
                j = Nall - i + 1
            End If
            For k = 1 To j
                mh1 = i + k - 1
                m = Idiag0(mh1) - mh1
                mh2 = m + i
                ' An entry exists only inside column mh1's stored height, that is, past the end of
                ' column mh1-1.
                If (mh2 > Idiag0(mh1 - 1)) Then
                    ZF0 = ZF0 + Tk(mh2) * TfD(mh1)
                End If
            Next
            ' The lower part is read from column i by symmetry, at most mb-1 columns to the left;
            ' for i = 9 and mb = 3 these are columns 8 and 7.
            j = i - 1
            If j > mb - 1 Then
                j = mb - 1
            End If
            If j > 0 Then
                m = Idiag0(i) - i
                For k = 1 To j
                    mh1 = i - k
                    mh2 = m + mh1
                    If mh2 > Idiag0(i - 1) Then
                        ZF0 = ZF0 + Tk(mh2) * TfD(mh1)
                    End If
                Next
            End If
            ZF(i) = ZF0
        Next
        ' The product goes to ZF first and is copied over TfD only after every row is done,
        ' because every row reads TfD.
        For i = 1 To Nall

            TfD(i) = ZF(i)
        Next

        For j = 1 To Nbound
            If Ntype < 3 Then

                i = Ndim * (Kcomp(Nrest(j)) - 1)
                If Ntype = 1 Then
                    iw = 3
                Else
                    iw = 6
                End If
            Else
                mh1 = Nrest(j)
                i = Lr(mh1) - 1
                iw = NvarP(Kcomp(mh1))

            End If
            For k = 1 To iw
                ' Only directions with Jdirect above 0 are changed. For those the result becomes
                ' Fdirect, and FdirOut holds the computed force minus Fdirect.
                If Jdirect(j, k) > 0 Then
                    mh1 = i + k
                    ZEP = TfD(mh1)
                    TfD(mh1) = Fdirect(j, k)
                    FdirOut(j, k) = ZEP - TfD(mh1)
                End If
            Next
        Next

        If Ntype = 1 Then
            fn1 = "＜" & fm1 & "節点番号，Ｆx、Ｆy、Ｆz＞"
        Else
            fn1 = "＜" & fm1 & "節点番号，Ｆx、Ｆy、Ｆz、Ｍx、Ｍy、Ｍz＞"
        End If

        SwK.WriteLine("----------------------------------------------")
        SwK.WriteLine("＊＊ 全節点の荷重出力 ＊＊")
        SwK.WriteLine(fn1)

        For j = 1 To Npoint

            If (Ntype < 3) Then
                k = Ndim * (Kcomp(j) - 1)
                If Ntype = 1 Then
                    iw = 3
                Else
                    iw = 6
                End If
            Else
                k = Lr(j) - 1
                iw = NvarP(Kcomp(j))
            End If
            ForceOut2(j, k, iw, Theta)

        Next

        ' After the all-node listing, TfD at each restrained node is overwritten with its FdirOut
        ' values for printing, so TfD there no longer holds the computed forces when this returns.
        SwK.WriteLine("----------------------------------------------")
        SwK.WriteLine("＊＊ 拘束節点の反力 ＊＊")
        SwK.WriteLine(fn1)
        For j = 1 To Nbound
            i = Nrest(j)
            If Ntype < 3 Then

                k = Ndim * (Kcomp(i) - 1)
                If Ntype = 1 Then
                    iw = 3
                Else
                    iw = 6
                End If
            Else
                k = Lr(i) - 1
                iw = NvarP(Kcomp(i))
            End If
            For m = 1 To iw
                mh1 = k + m
                TfD(mh1) = FdirOut(j, m)
            Next

            ForceOut2(i, k, iw, Theta)

        Next
    End Sub



End Class
