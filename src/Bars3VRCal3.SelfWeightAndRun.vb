' Applies bar self-weight as equivalent nodal loads and drives a complete static-plus-dynamic run
' from the form's Load event. WeightLoad (single precision, fixed Ndim-sized node blocks) and
' WeightLoad2 (double precision, variable Lr-based blocks with end-release kinds) both add into
' the shared load vector TfD and into the per-bar end force arrays. The Load handler then sets up
' numbering and element data, assembles and stores element matrices, applies restraints and solves
' the static case, and copies the result into TfS. Next it reduces the matrices and runs either
' direct time stepping or repeated-cycle iteration until the peak response settles. Progress is
' drawn on PictureBox1 and the progress bar, and the form closes itself when done.
Partial Public Class Bars3VRCal3

    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナの生成したコード "

#End Region

    ''' <summary>
    ''' Splits each bar's weight into equal end shears along its local y, z and x axes, and, only
    ''' when Ntype = 2, adds fixed-end moments. Worked case: gamma 1, dens 2, RlenBar 3 gives fload
    ''' 6; GravMulti(3) = -1 with CosYBar(i,3) = 1 gives cosyb -6 and qy -3 at each end. The Ntype =
    ''' 2 moment is then qy*L/6 = -3*3/6 = -1.5, which equals total load times length over twelve.
    ''' </summary>
    Private Sub WeightLoad()

        Dim i, j, jj, k, kj As Integer
        Dim cosxb, coszb, cosyb, dens, fload, gamma As Single
        Dim moment As Single
        Dim Tf(2) As Integer

        ' kj caches the last material number, so DataMat is read only when NumMat changes between
        ' consecutive elements. If the first element's material is 0, gamma keeps its initial 0
        ' and such elements get no weight.
        kj = 0
        For i = 1 To Nelem
            k = NumMat(i)
            If k <> kj Then
                kj = k
                gamma = DataMat(k, 3)
                dens = DataMat(k, 4)
            End If
            ' Bars whose material has gamma <= 0 contribute nothing, so weightless members skip
            ' the whole projection.
            If gamma > 0 Then
                For j = 1 To 2
                    jj = NNelem(i, j)
                    ' Tf(j) is the offset of the end node's block in TfD, with slots +1..+3 used
                    ' for forces and +4..+6 for moments. k and jj are reused as scratch below,
                    ' which is harmless because k is reloaded from NumMat at the top of each
                    ' element.
                    Tf(j) = Ndim * (Kcomp(jj) - 1)
                Next

                ' Total bar weight; it is later scaled by each nonzero GravMulti component.
                fload = gamma * dens * RlenBar(i)

                For j = 1 To 3
                    If GravMulti(j) <> 0 Then
                        Dim u As Single

                        ' u is the weight acting along global direction j, and cosyb, coszb and
                        ' cosxb are its components along the bar's three local axes taken from the
                        ' direction-cosine tables.
                        u = fload * GravMulti(j)
                        cosyb = u * CosYBar(i, j)
                        coszb = u * CosZBar(i, j)
                        cosxb = u * CosXBar(i, j)

                        If cosyb <> 0 Then
                            ' Half of the transverse component goes to each end; it is mapped back
                            ' to global components through the same local-y cosines before being
                            ' added at both nodes.
                            Dim qy As Single = 0.5 * cosyb
                            Dim px, py, pz As Single
                            px = qy * CosYBar(i, 1)
                            py = qy * CosYBar(i, 2)
                            pz = qy * CosYBar(i, 3)
                            For jj = 1 To 2
                                k = Tf(jj)
                                TfD(k + 1) = TfD(k + 1) + px
                                TfD(k + 2) = TfD(k + 2) + py
                                TfD(k + 3) = TfD(k + 3) + pz
                            Next
                            ' The recorded end shears are reduced by the same half-load at both
                            ' ends.
                            BarYShear(i, 1) = BarYShear(i, 1) - qy
                            BarYShear(i, 2) = BarYShear(i, 2) - qy
                            If Ntype = 2 Then
                                moment = qy * RlenBar(i) / 6
                                px = moment * CosZBar(i, 1)
                                py = moment * CosZBar(i, 2)
                                pz = moment * CosZBar(i, 3)
                                For jj = 1 To 2
                                    k = Tf(jj)
                                    ' The second end receives the moment with the opposite sign,
                                    ' giving the antisymmetric fixed-end pair; the bar's own Z
                                    ' moments are shifted by -moment and +moment to match.
                                    If jj = 2 Then
                                        px = -px
                                        py = -py
                                        pz = -pz
                                    End If
                                    TfD(k + 4) = TfD(k + 4) + px
                                    TfD(k + 5) = TfD(k + 5) + py
                                    TfD(k + 6) = TfD(k + 6) + pz
                                Next
                                BarZMoment(i, 1) = BarZMoment(i, 1) - moment
                                BarZMoment(i, 2) = BarZMoment(i, 2) + moment
                            End If
                        End If

                        If coszb <> 0 Then
                            Dim qz As Single = 0.5 * coszb
                            Dim px, py, pz As Single
                            px = qz * CosZBar(i, 1)
                            py = qz * CosZBar(i, 2)
                            pz = qz * CosZBar(i, 3)
                            For jj = 1 To 2
                                k = Tf(jj)
                                TfD(k + 1) = TfD(k + 1) + px
                                TfD(k + 2) = TfD(k + 2) + py
                                TfD(k + 3) = TfD(k + 3) + pz
                            Next
                            BarZShear(i, 1) = BarZShear(i, 1) - qz
                            BarZShear(i, 2) = BarZShear(i, 2) - qz
                            If Ntype = 2 Then
                                ' The sign is opposite to the y-direction case, and the moment
                                ' acts about local y, so it is projected with CosYBar and stored
                                ' in BarYMoment.
                                moment = -qz * RlenBar(i) / 6
                                px = moment * CosYBar(i, 1)
                                py = moment * CosYBar(i, 2)
                                pz = moment * CosYBar(i, 3)
                                For jj = 1 To 2
                                    k = Tf(jj)
                                    If jj = 2 Then
                                        px = -px
                                        py = -py
                                        pz = -pz
                                    End If
                                    TfD(k + 4) = TfD(k + 4) + px
                                    TfD(k + 5) = TfD(k + 5) + py
                                    TfD(k + 6) = TfD(k + 6) + pz
                                Next
                                BarYMoment(i, 1) = BarYMoment(i, 1) - moment
                                BarYMoment(i, 2) = BarYMoment(i, 2) + moment
                            End If
                        End If

                        If cosxb <> 0 Then
                            ' The axial part is split equally between the ends with no moment;
                            ' BarForce gets +qx at end 1 and -qx at end 2.
                            Dim qx As Single = 0.5 * cosxb
                            Dim px, py, pz As Single
                            px = qx * CosXBar(i, 1)
                            py = qx * CosXBar(i, 2)
                            pz = qx * CosXBar(i, 3)
                            For jj = 1 To 2
                                k = Tf(jj)
                                TfD(k + 1) = TfD(k + 1) + px
                                TfD(k + 2) = TfD(k + 2) + py
                                TfD(k + 3) = TfD(k + 3) + pz
                            Next
                            BarForce(i, 1) = BarForce(i, 1) + qx
                            BarForce(i, 2) = BarForce(i, 2) - qx
                        End If

                    End If

                Next

            End If

        Next

    End Sub

    ''' <summary>
    ''' Same self-weight treatment as WeightLoad but in Double, with node offsets from Lr and end
    ''' distribution chosen by KindElem. Kind 2 uses half shear at each end and moments w*L/12 at
    ''' both ends. Kind 3 puts 3/8 at end 1 and 5/8 at end 2 with a w*L/8 moment only at end 2. Kind
    ''' 4 mirrors this with the moment at end 1. Any other kind gets half shears only; its computed
    ''' moment is never applied.
    ''' </summary>
    Private Sub WeightLoad2()

        Dim i, j, jj, k, kj As Integer
        Dim cosxb, coszb, cosyb, dens, fload, gamma As Double
        Dim moment As Double
        Dim Tf(2) As Integer
        Dim q(2) As Double

        kj = 0
        For i = 1 To Nelem
            k = NumMat(i)
            If k <> kj Then
                kj = k
                gamma = DataMat(k, 3)
                dens = DataMat(k, 4)
            End If
            If gamma > 0 Then
                For j = 1 To 2
                    jj = NNelem(i, j)
                    ' Lr gives the start of the node's block in the variable-size numbering;
                    ' subtracting 1 lets the +1..+6 slot offsets work as in WeightLoad.
                    Tf(j) = Lr(jj) - 1
                Next

                fload = gamma * dens * RlenBar(i)

                For j = 1 To 3
                    If GravMulti(j) <> 0 Then
                        Dim u As Double

                        u = fload * GravMulti(j)
                        cosyb = u * CosYBar(i, j)
                        coszb = u * CosZBar(i, j)
                        cosxb = u * CosXBar(i, j)

                        If cosyb <> 0 Then
                            Select Case KindElem(i)
                                Case 3
                                    ' Example for kind 3 with cosyb = -8 and L = 2: q(1) = -3,
                                    ' q(2) = -5, moment = -8*2/8 = -2, applied only at end 2.
                                    q(1) = 3 * cosyb / 8
                                    q(2) = 5 * cosyb / 8
                                    moment = cosyb * RlenBar(i) / 8
                                Case 4
                                    q(1) = 5 * cosyb / 8
                                    q(2) = 3 * cosyb / 8
                                    moment = cosyb * RlenBar(i) / 8
                                Case Else
                                    q(1) = 0.5 * cosyb
                                    q(2) = q(1)
                                    moment = cosyb * RlenBar(i) / 12
                            End Select
                            For jj = 1 To 2
                                k = Tf(jj)
                                TfD(k + 1) = TfD(k + 1) + q(jj) * CosYBar(i, 1)
                                TfD(k + 2) = TfD(k + 2) + q(jj) * CosYBar(i, 2)
                                TfD(k + 3) = TfD(k + 3) + q(jj) * CosYBar(i, 3)
                                ' The moment is added at end 1 for kinds 2 and 4 and subtracted at
                                ' end 2 for kinds 2 and 3, so a released end never receives a
                                ' moment.
                                If KindElem(i) = 2 Or KindElem(i) = 4 Then
                                    If jj = 1 Then
                                        TfD(k + 4) = TfD(k + 4) + moment * CosZBar(i, 1)
                                        TfD(k + 5) = TfD(k + 5) + moment * CosZBar(i, 2)
                                        TfD(k + 6) = TfD(k + 6) + moment * CosZBar(i, 3)
                                    End If
                                End If
                                If KindElem(i) = 2 Or KindElem(i) = 3 Then
                                    If jj = 2 Then
                                        TfD(k + 4) = TfD(k + 4) - moment * CosZBar(i, 1)
                                        TfD(k + 5) = TfD(k + 5) - moment * CosZBar(i, 2)
                                        TfD(k + 6) = TfD(k + 6) - moment * CosZBar(i, 3)
                                    End If
                                End If
                            Next
                            BarYShear(i, 1) = BarYShear(i, 1) - q(1)
                            BarYShear(i, 2) = BarYShear(i, 2) - q(2)

                            ' The stored bar moments follow the same end rule as the nodal moments
                            ' above, keeping the bar results consistent with the load vector.
                            If KindElem(i) = 2 Or KindElem(i) = 4 Then
                                BarZMoment(i, 1) = BarZMoment(i, 1) - moment
                            End If
                            If KindElem(i) = 2 Or KindElem(i) = 3 Then
                                BarZMoment(i, 2) = BarZMoment(i, 2) + moment
                            End If
                        End If

                        If coszb <> 0 Then
                            Select Case KindElem(i)
                                Case 3
                                    q(1) = 3 * coszb / 8
                                    q(2) = 5 * coszb / 8
                                    ' As in WeightLoad, the z-direction moment has the opposite
                                    ' sign and is projected on the local y cosines.
                                    moment = -coszb * RlenBar(i) / 8
                                Case 4
                                    q(1) = 5 * coszb / 8
                                    q(2) = 3 * coszb / 8
                                    moment = -coszb * RlenBar(i) / 8
                                Case Else
                                    q(1) = 0.5 * coszb
                                    q(2) = q(1)
                                    moment = -coszb * RlenBar(i) / 12
                            End Select
                            For jj = 1 To 2
                                k = Tf(jj)
                                TfD(k + 1) = TfD(k + 1) + q(jj) * CosZBar(i, 1)
                                TfD(k + 2) = TfD(k + 2) + q(jj) * CosZBar(i, 2)
                                TfD(k + 3) = TfD(k + 3) + q(jj) * CosZBar(i, 3)
                                If KindElem(i) = 2 Or KindElem(i) = 4 Then
                                    If jj = 1 Then
                                        TfD(k + 4) = TfD(k + 4) + moment * CosYBar(i, 1)
                                        TfD(k + 5) = TfD(k + 5) + moment * CosYBar(i, 2)
                                        TfD(k + 6) = TfD(k + 6) + moment * CosYBar(i, 3)
                                    End If
                                End If
                                If KindElem(i) = 2 Or KindElem(i) = 3 Then
                                    If jj = 2 Then
                                        TfD(k + 4) = TfD(k + 4) - moment * CosYBar(i, 1)
                                        TfD(k + 5) = TfD(k + 5) - moment * CosYBar(i, 2)
                                        TfD(k + 6) = TfD(k + 6) - moment * CosYBar(i, 3)
                                    End If
                                End If
                            Next
                            BarZShear(i, 1) = BarZShear(i, 1) - q(1)
                            BarZShear(i, 2) = BarZShear(i, 2) - q(2)

                            If KindElem(i) = 2 Or KindElem(i) = 4 Then
                                BarYMoment(i, 1) = BarYMoment(i, 1) - moment
                            End If
                            If KindElem(i) = 2 Or KindElem(i) = 3 Then
                                BarYMoment(i, 2) = BarYMoment(i, 2) + moment
                            End If
                        End If

                        If cosxb <> 0 Then
                            ' The axial share is always split evenly, whatever the KindElem value,
                            ' since only bending distribution depends on the end kind.
                            Dim qx As Double = 0.5 * cosxb
                            Dim px, py, pz As Double
                            px = qx * CosXBar(i, 1)
                            py = qx * CosXBar(i, 2)
                            pz = qx * CosXBar(i, 3)
                            For jj = 1 To 2
                                k = Tf(jj)
                                TfD(k + 1) = TfD(k + 1) + px
                                TfD(k + 2) = TfD(k + 2) + py
                                TfD(k + 3) = TfD(k + 3) + pz
                            Next
                            BarForce(i, 1) = BarForce(i, 1) + qx
                            BarForce(i, 2) = BarForce(i, 2) - qx
                        End If

                    End If

                Next

            End If

        Next

    End Sub

    ''' <summary>
    ''' Runs the entire calculation synchronously inside the Load event. DoEvents calls keep the
    ''' window responsive, and status text is drawn directly on PictureBox1 through a Graphics
    ''' obtained from CreateGraphics, so it is not repainted if the box is invalidated.
    ''' </summary>
    Private Sub Bars3VRCal3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim i, j, Nbts As Integer
        Dim Nst, jj, k, kk, l, SetV, Nv, jnst, ncont, cntls, kv As Integer
        Dim delt As String, stim As String
        Dim exptm As Single
        Dim rstm As Single, vv1 As Single, vv2 As Single, vv3 As Single, vv4 As Single
        Dim cw As Single
        Dim gim As Graphics = PictureBox1.CreateGraphics
        Dim gFont As System.Drawing.Font
        Dim gBrush As Brush
        gFont = New Font("ＭＳ ゴシック", 9)
        gBrush = New SolidBrush(Color.Black)

        ' Shows the form before the long computation starts so the status drawing and labels are
        ' visible.
        Me.Show()

        Crate = 0.001
        stim = ""
        ' TimCal is called with 0 here and 1 at every later stage, each time filling stim for the
        ' status line.
        Call TimCal(0, stim)
        delt = "計算開始   " & stim
        gim.Clear(System.Drawing.Color.White)
        gim.DrawString(delt, gFont, gBrush, 1, 1)

        Label1.Text = "計算実施中！"
        Label2.Text = "しばらくお待ちください。"
        Label3.Text = ""

        ' Temporary coordinate arrays are filled by AxisValueTreat and passed to PnumImproveNew,
        ' which returns Nbts; they are released right after.
        Dim xs1(Npoint), ys1(Npoint), zs1(Npoint) As Single
        Call AxisValueTreat(xs1, ys1, zs1)
        Call PnumImproveNew(Nbts, xs1, ys1, zs1)
        xs1 = Nothing
        ys1 = Nothing
        zs1 = Nothing
        Application.DoEvents()

        Call InitBase()

        ' Mband takes the Nbts value from the renumbering, and Nbts is also passed to the setup,
        ' solver and stepping routines below.
        Mband = Nbts

        Call CosCalc()

        delt = "初期設定  "
        Call TimCal(1, stim)
        delt = delt & stim
        gim.Clear(System.Drawing.Color.White)
        gim.DrawString(delt, gFont, gBrush, 1, 1)

        Call InitialSet2S(Nbts)
        ' Self-weight is added only when a static load case exists and gravity is enabled; Ntype
        ' below 3 uses the fixed-block WeightLoad, otherwise WeightLoad2.
        If KindSLoad > 0 Then
            Call InitialSet1S()
            If KindGrav > 0 Then
                If Ntype < 3 Then
                    WeightLoad()
                Else
                    WeightLoad2()
                End If
            End If
        End If

        delt = "解析要素計算  "
        Call TimCal(1, stim)
        delt = delt & stim
        gim.Clear(System.Drawing.Color.White)
        gim.DrawString(delt, gFont, gBrush, 1, 1)

        Nst = 0
        Application.DoEvents()

        jj = 0
        ' Element matrices are built and stored one at a time; jj counts 1..99 and DoEvents runs
        ' on each 100th element.
        For k = 1 To Nelem
            Call ElemMatrix(k, Nst)
            Call StoreS()
            If jj < 99 Then
                jj = jj + 1
            Else
                Application.DoEvents()
                jj = 0
            End If
        Next

        If Nspring > 0 Then
            Call SpringSet()
        End If

        ' RKmatb keeps a copy of the first NumEff entries of Tk taken before any RestCond call
        ' below.
        For i = 1 To NumEff
            RKmatb(i) = Tk(i)
        Next

        If KindSLoad > 0 Then
            For i = 1 To Nbound
                If Ntype < 3 Then
                    ' Restrained node offset and DOF count: 3 for Ntype 1, 6 for Ntype 2, and
                    ' NvarP of the compacted node for variable-size numbering.
                    kk = Ndim * (Kcomp(Nrest(i)) - 1)
                    If Ntype = 1 Then
                        Nst = 3
                    Else
                        Nst = 6
                    End If
                Else
                    jj = Nrest(i)
                    kk = Lr(jj) - 1
                    Nst = NvarP(Kcomp(jj))
                End If
                For j = 1 To Nst
                    If Jdirect(i, j) > 0 Then
                        cw = Vdirect(i, j)
                        jj = kk + j
                        ' The load value at the restrained DOF is saved in Fdirect before RestCond
                        ' is called for it with the prescribed value cw.
                        Fdirect(i, j) = TfD(jj)
                        Call RestCond(jj, Nbts, Nall, cw)
                    End If
                Next
            Next

            ' Solver1 and Solver2 are called in this order; the solution is then read from TfD by
            ' the copy loop below.
            Call Solver1(Nall)
            Call Solver2(Nbts, Nall)
            ' Copies the static result from compacted numbering (Kcomp or Lr) into TfS in original
            ' node order (Ndim*(i-1) or LrD). Example with Ndim 6: node 4 stored as compacted node
            ' 2 maps TfD(7..12) to TfS(19..24).
            For i = 1 To Npoint
                If Ntype < 3 Then
                    k = Ndim * (i - 1)
                    kk = Ndim * (Kcomp(i) - 1)
                    Nst = Ndim
                Else
                    k = LrD(i) - 1
                    kk = Lr(i) - 1
                    Nst = NvarPD(i)
                End If
                For j = 1 To Nst
                    l = k + j
                    jj = kk + j
                    TfS(l) = TfD(jj)
                Next
            Next
        Else
            ' Without a static load case, TfS receives only the prescribed restraint values, and
            ' only when Kboundfree is 0.
            If Kboundfree = 0 Then
                For i = 1 To Nbound
                    If Ntype < 3 Then
                        kk = Ndim * (Nrest(i) - 1)
                        Nst = Ndim
                    Else
                        kk = LrD(Nrest(i)) - 1
                        Nst = NvarPD(Nrest(i))
                    End If
                    For j = 1 To Nst
                        If Jdirect(i, j) > 0 Then
                            cw = Vdirect(i, j)
                            jj = kk + j
                            TfS(jj) = cw
                        End If
                    Next
                Next
            End If
        End If
        Application.DoEvents()

        delt = "動解析初期設定  "
        Call TimCal(1, stim)
        delt = delt & stim
        gim.Clear(System.Drawing.Color.White)
        gim.DrawString(delt, gFont, gBrush, 1, 1)

        ' Restrained DOFs are flagged by setting Nodemb to 0 before MatrixReduct, matrix setup and
        ' the first result file; CmatSet runs only when KindVEqua is 1.
        If Kboundfree = 0 Then
            For i = 1 To Nbound
                If Ntype < 3 Then
                    kk = Ndim * (Nrest(i) - 1)
                    Nst = Ndim
                Else
                    kk = LrD(Nrest(i)) - 1
                    Nst = NvarPD(Nrest(i))
                End If
                For j = 1 To Nst
                    If Jdirect(i, j) > 0 Then
                        jj = kk + j
                        Nodemb(jj) = 0
                    End If
                Next
            Next
        End If

        Call MatrixReduct()
        Call MmatSet()
        If KindVEqua = 1 Then
            Call CmatSet()
        End If
        Call MatMaxCalc()
        Call ResFile1U()

        ' Load and state vectors are sized before stepping: vibration loads by NPvib, and
        ' acceleration, displacement and velocity pairs by Norder.
        ReDim FLoadVib(NPvib, 6)
        ReDim FLoadVibI(NPvib, 6)
        ReDim FLoadVibX(NPvib, 6)
        Beta = 0.25
        Nv = Norder
        ReDim Accel1(Nv)
        ReDim Accel2(Nv)
        ReDim Disp1(Nv)
        ReDim Disp2(Nv)
        ReDim Vel1(Nv)
        ReDim Vel2(Nv)
        Application.DoEvents()

        delt = "動解析開始  "
        Call TimCal(1, stim)
        delt = delt & stim
        gim.Clear(System.Drawing.Color.White)
        gim.DrawString(delt, gFont, gBrush, 1, 1)

        SetV = 0
        KVibOff = 0

        If KindLvib = 1 Then
            Call AccelPointSet()
        End If

        ' KAnal = 0 selects direct time stepping; any other value selects the repeated-cycle
        ' branch.
        If KAnal = 0 Then
            ' exptm is 1% of DTime so a last step landing just short of TimeMax is clamped to it.
            ' Example: TimeMax 1.0, DTime 0.3 gives times 0.3, 0.6, 0.9, then 1.2 is clamped to
            ' 1.0.
            exptm = 0.01 * DTime
            TimeNew = 0
            Nst = 0
            kv = 0
            ncont = 0
            Do
                Dim vltm As Date = Now
                Call TfVecClear(Nv)
                ' LoadVibNew runs at step 0, and again whenever the step count is a multiple of
                ' NstepF while ncont is 0. The current FLoadVib is copied into FLoadVibI first, so
                ' at step 0 it can run twice.
                If Nst = 0 Then
                    Call LoadVibNew(ncont, kv)
                End If
                cntls = Nst Mod NstepF
                If cntls = 0 And ncont = 0 Then
                    Dim x As Integer
                    For i = 1 To NPvib
                        For x = 1 To Ndim
                            FLoadVibI(i, x) = FLoadVib(i, x)
                        Next
                    Next
                    Call LoadVibNew(ncont, kv)
                End If

                ' Initial accelerations are computed only at step 0 and only when KindLvib is 0,
                ' the case in which AccelPointSet was skipped.
                If Nst = 0 AndAlso KindLvib = 0 Then
                    Call AccelInit(Nbts)
                End If

                If ncont > -2 Then
                    Call LoadVibSet(ncont, KindLvib, Nst, NstepF)
                End If

                ' Step 0 records the initial state only; acceleration and displacement updates
                ' start from step 1.
                If Nst > 0 Then
                    Call AccelCalc(Nbts)

                    Call DispCalc()
                End If

                ' Results and forces are written at step 0 and every Nstep steps; cntls = -1 marks
                ' that this step was already written.
                cntls = Nst Mod Nstep
                If Nst = 0 Or cntls = 0 Then
                    Call RoundTreat(KindTime, NbTime, TimeNew)
                    Call ResFile2(ncont, Nst)
                    Call ForceCalc(Nst)
                    Call ForceCalc2(Nst, Nbts)
                    cntls = -1
                End If

                ' On the final step the loop exits, first writing results if the regular Nstep
                ' output did not already cover this step.
                If TimeNew >= TimeMax Then
                    If cntls < 0 Then
                        Exit Do
                    Else
                        Call RoundTreat(KindTime, NbTime, TimeNew)
                        Call ResFile2(ncont, Nst)
                        Call ForceCalc(Nst)
                        Call ForceCalc2(Nst, Nbts)
                        Exit Do
                    End If
                End If

                delt = "ｽﾃｯﾌﾟ" & Str(Nst) & " 終了  "
                Call TimCal(1, stim)
                delt = delt & stim
                gim.Clear(System.Drawing.Color.White)
                gim.DrawString(delt, gFont, gBrush, 1, 1)

                ProgressBar1.Value = CInt(100 * TimeNew / TimeMax)

                ' The remaining-time estimate starts after step 1, using the remaining step count
                ' and the duration of the current step.
                If Nst > 1 Then
                    rstm = TimeMax / DTime - Nst
                    vv4 = TimeLap(vltm, Now)
                    Call ReqTime(1, rstm, vv4)
                End If

                Nst = Nst + 1
                TimeNew = Nst * DTime
                If TimeNew + exptm > TimeMax Then
                    TimeNew = TimeMax
                End If

                Call NewStep(Nv)
                Application.DoEvents()
            Loop
        Else
            ' One load cycle is split into NdivCyc steps; for example FreqLVib 2 and NdivCyc 50
            ' give DTime 0.01.
            DTime = 1 / FreqLVib / NdivCyc

            ReDim Accel0(Nv)
            ReDim Disp0(Nv)
            ReDim Vel0(Nv)

            ' vv1 counts down the steps left for the progress bar, starting at the maximum
            ' possible number, (NKmax + 1) cycles of NdivCyc steps.
            vv1 = (NKmax + 1) * NdivCyc
            vv2 = vv1

            Call TfVecClear(Nv)

            Call LoadVibSet2(KindLvib, 0)

            If KindLvib = 0 Then
                Call AccelInit(Nbts)
            End If

            ' The initial state is copied into both the 1 and 0 arrays as the starting point of
            ' the cycle iteration.
            For i = 1 To Nv
                Accel1(i) = Accel2(i)
                Disp1(i) = Disp2(i)
                Vel1(i) = Vel2(i)
                Accel0(i) = Accel2(i)
                Disp0(i) = Disp2(i)
                Vel0(i) = Vel2(i)
            Next

            ' Runs up to NKmax + 1 cycles. SetV tracks the phase: 0 means still iterating, 1 means
            ' converged and recording one more cycle, 2 means recorded, 3 means displacement
            ' stayed zero.
            For jnst = 1 To NKmax + 1
                DeltaMax = 0
                For i = 1 To NdivCyc
                    Dim vltm As Date = Now
                    Call TfVecClear(Nv)

                    Call LoadVibSet2(KindLvib, i)

                    Call AccelCalc(Nbts)

                    Call DispCalc()

                    Call DispCheck()

                    ' Results and forces are written each step only during the recording cycle
                    ' that follows convergence.
                    If SetV > 0 Then
                        Call ResFile2(0, i)
                        Call ForceCalc(i)
                        Call ForceCalc2(i, Nbts)
                    End If

                    If i = NdivCyc Then
                        ' Convergence is checked from the second cycle on, since the first cycle
                        ' only sets DeltaMaxb.
                        If jnst > 1 Or SetV > 0 Then
                            If SetV > 0 Then
                                Call ConvResult(SetV, jnst)
                                SetV = 2
                            Else
                                ' Converged when the change in peak response is below
                                ' DeltaMax*EpsCalc. Example: 0.0100 vs 0.0099 with EpsCalc 0.02
                                ' gives 0.0001 < 0.0002.
                                vv3 = Math.Abs(DeltaMax - DeltaMaxb)
                                ' Both peaks zero means no response, so SetV = 3 leaves the inner
                                ' loop, skipping the status update and NewStep; the outer loop
                                ' then stops because SetV > 1.
                                If DeltaMax = 0 And vv3 = 0 Then
                                    SetV = 3
                                    Exit For
                                End If

                                If vv3 < DeltaMax * EpsCalc Then
                                    Call ConvResult(SetV, jnst)
                                    Call InitAdjust(Nv)
                                    TimeNew = 0
                                    Call ResFile2(0, 0)
                                    Call ForceCalc(0)
                                    Call ForceCalc2(0, Nbts)
                                    SetV = 1
                                    ' After convergence the progress counter is reset so the bar
                                    ' tracks just the one recording cycle, and the start state is
                                    ' written at time 0.
                                    vv1 = NdivCyc + 1
                                    vv2 = vv1
                                End If
                            End If

                        End If
                        DeltaMaxb = DeltaMax

                        ' While not yet converged, InitAdjust is called at the end of each cycle
                        ' before the next one starts.
                        If SetV = 0 Then
                            Call InitAdjust(Nv)
                        End If
                    End If

                    delt = "ik=" & Str(jnst) & " istep=" & Str(i) & " 終了  "
                    Call TimCal(1, stim)
                    delt = delt & stim
                    gim.Clear(System.Drawing.Color.White)
                    gim.DrawString(delt, gFont, gBrush, 1, 1)

                    vv1 = vv1 - 1
                    ProgressBar1.Value = CInt(100 * (vv2 - vv1) / vv2)

                    vv4 = TimeLap(vltm, Now)
                    Call ReqTime(1, vv1, vv4)

                    ' TimeNew advances only in the recording cycle, giving output times 0 to one
                    ' period.
                    If SetV = 1 Then
                        TimeNew = TimeNew + DTime
                    End If
                    Call NewStep(Nv)
                    Application.DoEvents()

                Next

                ' Leaving after the recording cycle (SetV 2) or a zero response (SetV 3) skips any
                ' remaining cycles.
                If SetV > 1 Then
                    Exit For
                End If
            Next
        End If

        delt = "ｽﾃｯﾌﾟ計算終了   "
        Call TimCal(1, stim)
        delt = delt & stim
        gim.Clear(System.Drawing.Color.White)
        gim.DrawString(delt, gFont, gBrush, 1, 1)

        ' The final result file is written for every outcome except a zero displacement response.
        If SetV < 3 Then
            Call ResFile3(SetV)
        End If

        ProgressBar1.Value = 100
        Call TimCal(1, stim)
        delt = "END   " & stim
        ' SwK is closed here, so nothing may be written to it after this point.
        SwK.WriteLine(delt)
        SwK.Close()

        Label1.Text = "計算終了！"
        ' Success is reported for time stepping or a completed recording cycle; otherwise the
        ' message states non-convergence (0), convergence without enough cycles left to record (1)
        ' or zero displacement (3).
        If KAnal = 0 Or SetV = 2 Then
            Label2.Text = "計算結果をファイルへ出力しました。"
            delt = "計算が終了しました。"
            delt = delt & vbCrLf & CalcRes
        Else
            Label2.Text = "計算結果は出力されませんでした。"
            Select Case SetV
                Case 0
                    delt = "収束しませんでした！"
                Case 1
                    delt = "収束しましたが、計算回数不足です！"
                Case 3
                    delt = "変位が0のままです！"
            End Select
        End If
        Label3.Text = "計算終了   " & stim

        Me.BringToFront()
        ' In interactive mode a message box reports the result; in batch mode only Kfinish is set
        ' to 1 before the form closes.
        If KindBatch = 0 Then
            MsgBox(delt, , "計算確認")
        Else
            Kfinish = 1
        End If

        gFont.Dispose()
        gBrush.Dispose()
        gim.Dispose()
        Me.Close()
    End Sub

End Class
