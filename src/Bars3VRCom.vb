''' <summary>
''' Shared state and helpers for viewing a 3-D two-node frame model and its vibration results.
''' Loaders read UTF-8 text into module arrays: nodes, two-node elements, supports, materials,
''' loads, damping and vibration input. The drawing code chains AxisSet for scaled displacements,
''' ModelTrans with a rotation matrix, and CoordiChange and PerspecCalc for projection, then
''' ElemSort for back-to-front order. DrawScale fixes the pixel scale that XYCalc and the mouse
''' routines use in both directions. KdrawElem filters every bounding, picking and sorting scan, so
''' Elem3DPrep or AxisValueTreat must size it first. Small files in DirOpen keep menu options and
''' recent-file lists.
''' </summary>
Module Bars3VRCom
    ''' <summary>
    ''' Single-precision pi. TmatrixCalD, TmatrixCalE and VCosCalc turn degrees into radians with
    ''' Pai / 180, and VCosCalc adds it to move an azimuth into the left half-plane.
    ''' </summary>
    Public Const Pai As Single = 3.141593
    Public Const Dpai As Single = 6.283185
    Public AngleN As Single
    ''' <summary>
    ''' Set by DrawScale as vertical DPI over horizontal DPI. The test Cfix &lt; 1 in DrawScale,
    ''' MouseCalc, MouseCalcS and XYCalc decides which axis absorbs the correction, so all four must
    ''' branch the same way.
    ''' </summary>
    Public Cfix As Single 'アスペクト比
    Public CalcRes As String
    Public Cr As String
    Public CoeffK As Single
    Public CoeffM As Single
    Public KindVEqua As Integer
    ''' <summary>
    ''' Multiplier that AxisSet applies to displacements. DispRateSet and DispRateAnim produce it
    ''' through AdjustRatio, which rounds it down and floors it at 1.
    ''' </summary>
    Public DispRatio As Single
    Public DistFactor As Single
    Public DirOpen As String
    Public DTime As Single
    Public EpsCalc As Single
    Public EyeAngle As Single
    ''' <summary>
    ''' PerspecCalc subtracts it from the view y coordinate before projecting, and DistComp measures
    ''' depth from a point at this height.
    ''' </summary>
    Public Eyeh As Single
    Public FreqLVib As Single
    Public Fgraph As String
    Public Fm As String
    Public Fstruct As String
    Public Fy As String
    Public Fy2 As String
    Public Title As String
    ''' <summary>
    ''' Start instant recorded by TimCal with ktim ≤ 0 and read by later TimCal calls to report
    ''' elapsed time.
    ''' </summary>
    Public Timst As Date
    Public HFactor As Single
    Public InitCond As Integer
    Public InOut As Integer
    Public KAnal As Integer
    Public Kboundfree As Integer
    Public KdataBackup As Integer
    ''' <summary>
    ''' Nonzero while the loaded data has unsaved edits. DataStoreCheck asks before discarding it
    ''' and clears it when the user answers Yes.
    ''' </summary>
    Public KdataChange As Integer
    ''' <summary>
    ''' KE1..KE2 is the element range that DispRateSet and DispRateAnim measure; Elem3DPrep resets
    ''' it to 1..Nelem.
    ''' </summary>
    Public KE1 As Integer   '要素表示プログラムKE1～KE2
    Public KE2 As Integer   '　　　　〃
    Public KfileOK As Integer
    Public Kfinish As Integer
    Public KindDamp As Integer
    Public KindBatch As Integer
    Public KindGraph As Integer
    Public KindGrav As Integer
    Public KindLvib As Integer
    Public KindPost As Integer
    Public KindSLoad As Integer
    Public KmouseDchange As Integer
    Public KmouseElem As Integer
    Public KmousePoint As Integer
    Public KnewUFileA As Integer
    Public KnewUFileB As Integer
    Public KnumSize As Integer
    Public KnumSb As Integer
    Public Kscreen As Integer
    Public Kstep As Integer
    Public Kvalue As Integer       '　座標計算値 0:なし　1:あり
    Public KvalueG As Integer      '　2020/8/22
    Public Mprop As Integer        '材料特性データの数
    Public MultiColor As Integer   '0: 単色  1: 複数色
    Public Nall As Integer         'NPvib + Nbound
    Public Nbound As Integer       '境界条件を設定する節点の数
    Public Ndamp As Integer        'ダンパーの個数 
    Public Ndim As Integer         '要素上節点の自由度の数
    Public NdivCyc As Integer      '　周期解析の周期内分割数
    Public Nelem As Integer        '解析に用いる要素数　普通はNelem 
    ''' <summary>
    ''' Count of drawn elements found by the last ElemSort call, and the last used index of KEorder.
    ''' </summary>
    Public NEdraw As Integer       '要素描画の対象となる個数
    Public NKmax As Integer        '解析に用いた積分ステップの数
    Public NLvib As Integer        '振動外力のメッシュ数
    Public Nmat As Integer         '材料数
    Public Norder As Integer       '剛性マトリックスの次数
    Public NPgraph As Integer      '空間図上に描く節点の数　普通はNpoint
    Public Npoint As Integer       '全節点数
    Public NPvib As Integer        '振動外力与点の数
    Public NstepF As Integer       '最終位置の時間メッシュ Kstep
    Public Nstep As Integer
    Public Nspring As Integer
    Public Nsurf As Integer        '面荷重の数  2020/9/5
    Public Ntype As Integer
    Public Nforce As Integer
    Public NvibTime As Integer
    Public Nvar As Integer
    Public NPrefer() As Integer
    Public TimeNew As Single
    Public TimeMax As Single
    ''' <summary>
    ''' Per-element angle in degrees read from the structure file. VCosCalc converts it to radians
    ''' and negates it before building the element's axes.
    ''' </summary>
    Public AngleYBar() As Single
    ''' <summary>
    ''' DistComp adds it to model y when measuring the distance from the eye, the same role the
    ''' rlenb argument plays in CoordiChange.
    ''' </summary>
    Public Rlenmodel As Single
    Public Rlenmax As Single
    Public XaxisMax As Single
    ''' <summary>
    ''' Model coordinate that XYCalc maps to pixel column Xlower; YaxisMin likewise maps to pixel
    ''' row Yupper.
    ''' </summary>
    Public XaxisMin As Single
    Public XE(2) As Single
    ''' <summary>
    ''' Pixel column of the left edge of the plot area. XYCalc adds it and MouseCalc subtracts it.
    ''' </summary>
    Public Xlower As Single
    Public Xupper As Single
    ''' <summary>
    ''' Slots 1 and 2 hold the two ends of a mouse drag. DrawFocusRect and RotateCalc use them as
    ''' they stand. MouseCalc overwrites them in place with plot coordinates.
    ''' </summary>
    Public Xmouse(2) As Single
    Public XRotate As Single
    ''' <summary>
    ''' Pixels per model unit, chosen by DrawScale so that the region fits both ways. XYCalc
    ''' multiplies by it and the mouse routines divide by it, so it must be nonzero before any mouse
    ''' conversion.
    ''' </summary>
    Public XYscale As Single
    Public YaxisMax As Single
    Public YaxisMin As Single
    Public YE(2) As Single
    Public Ylower As Single
    ''' <summary>
    ''' Pixel row of the top of the plot area. Screen y grows downward, so XYCalc subtracts the
    ''' scaled model y from it.
    ''' </summary>
    Public Yupper As Single
    Public Ymouse(2) As Single
    Public YRotate As Single
    Public ZE(2) As Single
    Public ZRotate As Single
    ''' <summary>
    ''' Recent-file list. Slot 0 holds the name being added, and slots 1–6 hold the list, most
    ''' recent first, persisted by UseFileAIn and UseFileAOut.
    ''' </summary>
    Public UFileA(6) As String
    ''' <summary>
    ''' Second recent-file list, kept the same way by UFileAddB, UseFileBIn and UseFileBOut.
    ''' </summary>
    Public UFileB(6) As String
    Public KPgraph(20) As Integer
    Public Cmatrix() As Single
    ''' <summary>
    ''' Filled by VCosCalc from the third column of each element's TransMat. Rows are elements and
    ''' columns 1–3 are the x, y, z components.
    ''' </summary>
    Public CosYBar(,) As Single '　要素局所座標系ｙ軸の方向余弦
    Public Cspring(,) As Single
    ''' <summary>
    ''' Per damper, the four values that follow the two node numbers in the file. DampErrorCheck
    ''' requires column 4 to be positive.
    ''' </summary>
    Public DataDamp(,) As Single
    Public DataFreq(,) As Single
    Public DataMat(,) As Single
    Public FLvibTime(,) As Single
    Public Force(,) As Single
    Public Fspring(,) As Single
    Public GravMulti(3) As Single
    ''' <summary>
    ''' One flag per vibration-load node and degree of freedom. A positive entry marks a loaded
    ''' direction, which DfileOutU names with u, v, w, θx, θy or θz.
    ''' </summary>
    Public JLoadVib(,) As Integer
    Public Jdirect(,) As Integer
    Public KdispMatR() As Integer
    Public Kdispmb() As Integer
    Public KEorder() As Integer '描画要素を奥から手前の順に並べる
    Public KEsurf() As Integer
    Public NodeMatR() As Integer
    Public Nodemb() As Integer
    Public Nrest() As Integer
    Public NvarPD() As Integer
    Public RMmatrix() As Single
    Public RouMat() As Single
    Public Tdisp(,) As Single '変位の表示用変数
    Public Tu() As Single
    Public Vdirect(,) As Single
    Public Xdata() As Single  '節点の表示用座標
    Public Ydata() As Single
    Public Zdata() As Single
    Public AxisMin(3) As Single
    Public AxisMax(3) As Single
    Public CenterPos(3) As Single
    Public KindElem() As Integer         '要素（IE)番号から、要素の種類（1～3）を設定
    ''' <summary>
    ''' Two node numbers per damper. DampErrorCheck requires the first to be a real node, while a
    ''' second of zero or below is accepted.
    ''' </summary>
    Public KPdamp(,) As Integer
    Public KPforce() As Integer
    Public KPspring(,) As Integer
    Public KPvib() As Integer
    ''' <summary>
    ''' Column 1 is the start node and column 2 the end node. Every routine in this module reads
    ''' only these two columns.
    ''' </summary>
    Public NNelem(,) As Integer          '要素（IE)番号、番目から、要素と節点数を設定
    Public NumMat() As Integer
    Public PnormYB() As Single
    Public PnormZB() As Single
    Public Ptang() As Single
    ''' <summary>
    ''' 4×4 homogeneous transform used from index 1. TMatrixCos writes it, and ModelTrans and
    ''' VCosCalc read only rows 1–3.
    ''' </summary>
    Public TransMat(4, 4) As Single
    Public Xmodel() As Single '描画用座標 Xdata、Xnewの複製
    Public Ymodel() As Single
    Public Zmodel() As Single
    Public Xmodel2() As Single '2次元モデル座標
    Public Ymodel2() As Single
    Public Zmodel2() As Single
    ''' <summary>
    ''' AxisSet writes Xdata + DispRatio × displacement here.
    ''' </summary>
    Public Xnew() As Single      '　　 〃　　　変位を考慮した全体座標
    Public Ynew() As Single
    Public Znew() As Single
    ''' <summary>
    ''' Screen coordinates written by PerspecCalc when it is given these arrays. DistComp reads them
    ''' to find where two elements cross on screen.
    ''' </summary>
    Public Xscreen() As Single
    Public Yscreen() As Single '　　 〃　　　スクリーン座標
    Public Xscreen2() As Single
    Public Yscreen2() As Single
    Public Xview() As Single  '　　 〃　　　3次元透視変換後の座標
    Public Yview() As Single
    Public Zview() As Single
    Public Xview2() As Single
    Public Yview2() As Single
    Public Zview2() As Single
    ''' <summary>
    ''' Every bounding, picking, sorting and displacement scan in this module skips elements whose
    ''' entry is 0 or less, so the array must be sized to Nelem before any of them runs.
    ''' </summary>
    Public KdrawElem() As Integer   '要素（IE）を描画（1）するか否か（0）を表す
    ''' <summary>
    ''' Per node, the first global variable number, written by NvarPDSet.
    ''' </summary>
    Public LrD() As Integer

    '========================================================
    Public Sub AccDataCheck(ByRef kh As Integer)
        '振動解析で要素のすべての節点が加速度指定されていない場合は
        'KAnal、NPvib、KPvib、Nelem、NNelem(,)
        '          O     I      IO   I    I 
        Dim i, j, ke, np, nb As Integer
        ' Returns kh = 2 when every element has at least one of its two end nodes among
        ' KPvib(1..NPvib), and 0 otherwise. Outside KAnal = 1 the check is skipped and kh stays 0;
        ' with KAnal = 1 and no elements, kh is 2. Example: elements 1–2 and 2–3 with KPvib = {2}
        ' give 2, and adding element 4–5 gives 0.
        kh = 0
        If KAnal = 1 Then
            kh = 2
            For nb = 1 To Nelem
                ' np flags that this element touches a vibration node. The first element left with
                ' np = 0 ends the whole scan.
                np = 0
                For i = 1 To 2
                    ke = NNelem(nb, i)
                    For j = 1 To NPvib
                        If ke = KPvib(j) Then
                            np = 1
                            ' Leaves only the search over KPvib. The element's other end node is
                            ' still checked, which cannot clear np.
                            Exit For
                        End If
                    Next j
                Next i
                If np = 0 Then
                    kh = 0
                    Exit Sub
                End If
            Next nb
        End If
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub AdjustRatio(ByRef ratio As Single)
        'DispRatio	10の整数指数乗　ただし、1～10の間の数値
        Dim k As Integer
        Dim lx As Single
        ' lx is the scale that makes the largest displacement 5% of the model size.
        lx = 0.05F / ratio
        ' A scale below 1 is never used; small models with large displacements are drawn at true
        ' size, and so are zero displacements, whose scale would be infinite.
        If lx < 1 Or ratio = 0 Then
            ratio = 1
            Exit Sub
        End If
        '-----------------------------
        Dim xx As Single
        ' Scales from 1 up to 10 keep one decimal, truncated: lx = 5.37 gives 5.3.
        If lx < 10.0# Then
            xx = lx * 10
            ratio = Int(xx) / 10.0#
            Exit Sub
        End If
        ' Larger scales keep two significant digits, truncated. The loop divides by 10 until xx is
        ' below 10, counting k; then xx·10 is truncated and multiplied back by 10^(k−1). Example:
        ' lx = 250 gives xx = 2.5, k = 2, Int(25) = 25, ratio 250. lx = 37 gives k = 1 and ratio
        ' 37.
        xx = lx
        k = 0
        Do
            xx = xx / 10
            k = k + 1
        Loop While xx >= 10
        xx = Int(xx * 10)
        If k < 2 Then
            ratio = xx
        Else
            ratio = xx * (10.0# ^ (k - 1))
        End If
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub AxisCheck(ByVal k1 As Integer, ByVal k2 As Integer, ByRef rlenmaxb As Single,
                         ByRef xd() As Single, ByRef yd() As Single, ByRef zd() As Single)
        'k1～k2の範囲の節点番号をもとに座標の最大最小を調べ
        '全軸の範囲長の最大値rlenmaxをもとめる
        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        Dim i, j, ip, k As Integer
        ' Finds the bounding box over the end nodes of drawn elements k1..k2, using the coordinate
        ' arrays passed in, so it serves both original and displaced coordinates. The box goes
        ' into the shared AxisMin and AxisMax (indices 1–3), and rlenmaxb receives the longest
        ' side. If no element in the range is drawn, both arrays keep their earlier contents and
        ' rlenmaxb comes from those.
        Dim nx As Integer
        Dim rlen, xx As Single
        nx = 0
        For i = k1 To k2
            If KdrawElem(i) <= 0 Then
                GoTo lp1
            End If
            For k = 1 To 2
                ip = NNelem(i, k)
                '初回
                If nx = 0 Then
                    ' The first node seen seeds both minimum and maximum, so no sentinel value is
                    ' needed.
                    nx = 1
                    AxisMin(1) = xd(ip)
                    AxisMin(2) = yd(ip)
                    AxisMin(3) = zd(ip)
                    For j = 1 To 3
                        AxisMax(j) = AxisMin(j)
                    Next j
                Else
                    '最小値、最大値判定 
                    For j = 1 To 3
                        Select Case j
                            Case 1
                                xx = xd(ip)
                            Case 2
                                xx = yd(ip)
                            Case 3
                                xx = zd(ip)
                        End Select
                        ' The minimum never exceeds the maximum, so a value below the minimum
                        ' cannot also raise the maximum; that is why ElseIf is enough.
                        If xx < AxisMin(j) Then
                            AxisMin(j) = xx
                        ElseIf xx > AxisMax(j) Then
                            AxisMax(j) = xx
                        End If
                    Next j
                End If
            Next k
lp1:
        Next i
        '　　　軸の理論長さを求める
        '　　　　　−－－－－－－
        rlenmaxb = AxisMax(1) - AxisMin(1)
        For j = 2 To 3
            xx = AxisMax(j) - AxisMin(j)
            If xx > rlenmaxb Then rlenmaxb = xx
        Next j
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub AxisCheckS(ByVal k1 As Integer, ByRef k2 As Integer, ByRef xmin As Single,
                          ByRef xmax As Single, ByRef ymin As Single, ByRef ymax As Single,
                          ByRef xdb() As Single, ByRef ydb() As Single)
        '　スクリーン座標の最大、最小調査
        Dim i, j, ip As Integer
        ' Screen-space counterpart of AxisCheck. It finds the x, y extent of the end nodes of
        ' drawn elements k1..k2 and returns it through the four ByRef bounds instead of shared
        ' arrays. If no element in the range is drawn, the bounds keep the values the caller
        ' passed. k2 is ByRef but never changed.
        Dim nx As Integer
        nx = 0
        For i = k1 To k2
            If KdrawElem(i) <= 0 Then
                GoTo lp1
            End If
            For j = 1 To 2
                ip = NNelem(i, j)
                If nx = 0 Then
                    nx = 1
                    xmin = xdb(ip)
                    xmax = xmin
                    ymin = ydb(ip)
                    ymax = ymin
                Else
                    If xdb(ip) < xmin Then
                        xmin = xdb(ip)
                    ElseIf xdb(ip) > xmax Then
                        xmax = xdb(ip)
                    End If
                    If ydb(ip) < ymin Then
                        ymin = ydb(ip)
                    ElseIf ydb(ip) > ymax Then
                        ymax = ydb(ip)
                    End If
                End If
            Next j
lp1:
        Next i
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub AxisSet(ByRef tdb(,) As Single)
        '各軸座標の倍率切換設定　　　　　　　
        Dim i As Integer
        '節点の適用倍率の設定				
        For i = 1 To Npoint
            ' Displaced position = original + DispRatio × displacement on each axis. tdb rows are
            ' node numbers and columns 1–3 the x, y, z components. Example: Xdata 2.0,
            ' displacement 0.001 and DispRatio 250 give Xnew 2.25. Xnew, Ynew and Znew must
            ' already hold Npoint + 1 entries.
            Xnew(i) = Xdata(i) + DispRatio * tdb(i, 1)
            Ynew(i) = Ydata(i) + DispRatio * tdb(i, 2)
            Znew(i) = Zdata(i) + DispRatio * tdb(i, 3)
        Next i
    End Sub
    '--------------------------------------------------------------------------------

    '--------------------------------------------------------------------------------

    Public Sub AxisValueTreat(ByRef xbuf() As Single, ByRef ybuf() As Single, ByRef zbuf() As Single)
        ' Copies the node coordinates into the three buffers, rounded to a step tied to the model
        ' size. It first marks every element drawn, which resets any selection, then measures the
        ' span with AxisCheck and takes 1/50000 of it as the step. The loops turn that step into a
        ' power of ten: kf = 0 rounds to 10^kq, kf = 1 to 10^−kq. The buffers need Npoint + 1
        ' entries.
        Dim i, ke, kp, kf, kq As Integer
        Dim rlend, lenx As Single
        ReDim KdrawElem(Nelem)
        For i = 1 To Nelem
            KdrawElem(i) = 1
        Next i
        AxisCheck(1, Nelem, rlend, Xdata, Ydata, Zdata)
        lenx = rlend * 0.00002
        kq = 0
        ' Example: span 1000 gives lenx 0.02. Int gives 0, so kf = 1, and lenx is multiplied by 10
        ' until CInt is positive: 0.2 (kq = 1), then 2 (kq = 2), so coordinates round to 0.01.
        ' Span 1 000 000 gives lenx 20, kf = 0, one division to 2, kq = 1, and rounding to tens.
        kp = CInt(Int(lenx))
        If kp > 0 Then
            kf = 0
            Do While CInt(lenx) >= 10
                kq = kq + 1
                lenx = 0.1 * lenx
            Loop
        Else
            kf = 1
            Do While CInt(lenx) <= 0
                kq = kq + 1
                lenx = 10 * lenx
            Loop
        End If
        For i = 1 To Npoint
            xbuf(i) = Xdata(i)
            ybuf(i) = Ydata(i)
            zbuf(i) = Zdata(i)
        Next i
        For i = 1 To Npoint
            ' Exact zeros are copied unchanged. Other values go through RoundTreat, so 3.14159
            ' becomes 3.14 when kf = 1 and kq = 2.
            If Xdata(i) <> 0 Then RoundTreat(kf, kq, xbuf(i))
            If Ydata(i) <> 0 Then RoundTreat(kf, kq, ybuf(i))
            If Zdata(i) <> 0 Then RoundTreat(kf, kq, zbuf(i))
        Next i
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub CfileInputU(ByVal fxx As String, ByRef kh As Integer, ByVal kstepx As Integer)
        'UTF-8構造データファイルの入力			KAnal、KstepX 、時間
        '－－－－－－－－－－－－－－－－－－                I   I
        Dim cyc As Integer
        Dim ch As String()
        Dim kx As Integer
        ' Reads either the analysis parameters or the time of one output step from a result file.
        ' kstepx < 0 selects the parameter block; otherwise the file is scanned for the step
        ' marker whose number equals kstepx. kh becomes 1 once the wanted block is found.
        kh = 0
        ' Without the marker line the read stops at end of file with kh still 0. The reader is
        ' closed on every exit, including a read that throws.
        Using sr As New IO.StreamReader(fxx)
            Dim ln As String
            If kstepx < 0 Then
                Do
                    ln = sr.ReadLine
                Loop Until ln = "＜パラメーター条件＞" Or ln Is Nothing
                If ln Is Nothing Then Exit Sub
                kh = 1
                ' Each parameter line is "label,value", and only field 1 is used. KAnal = 0 takes
                ' TimeMax, DTime, NstepF and Nstep; any other KAnal takes NKmax, NdivCyc and
                ' EpsCalc. The lines must appear in exactly this order.
                If KAnal = 0 Then
                    ch = sr.ReadLine.Split(","c)
                    TimeMax = CSng(ch(1))
                    ch = sr.ReadLine.Split(","c)
                    DTime = CSng(ch(1))
                    ch = sr.ReadLine.Split(","c)
                    NstepF = CInt(ch(1))
                    ch = sr.ReadLine.Split(","c)
                    Nstep = CInt(ch(1))
                Else
                    ch = sr.ReadLine.Split(","c)
                    NKmax = CInt(ch(1))
                    ch = sr.ReadLine.Split(","c)
                    NdivCyc = CInt(ch(1))
                    ch = sr.ReadLine.Split(","c)
                    EpsCalc = CSng(ch(1))
                End If
            Else
                ' Every marker line read updates TimeNew (and AngleN in the periodic branch), so
                ' on exit they hold the values of the matching step. The loop ends only when a
                ' marker with number kstepx is read.
                If KAnal = 0 Then
                    Do
                        ch = sr.ReadLine.Split(","c)
                        If ch(0) = "＜時間メッシュ番号、時間＞" Then
                            cyc = CInt(ch(1))
                            TimeNew = CSng(ch(2))
                            If cyc = kstepx Then Exit Do
                        End If
                    Loop
                    kh = 1
                Else
                    Do
                        ch = sr.ReadLine.Split(","c)
                        If ch(0) = "＜周期内メッシュ番号、角度、周期内時間＞" Then
                            cyc = CInt(ch(1))
                            AngleN = CSng(ch(2))
                            TimeNew = CSng(ch(3))
                            If cyc = kstepx Then Exit Do
                        End If
                    Loop
                    kh = 1
                End If
            End If
        End Using
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub ColorSet(ByVal kb As Integer, ByRef colorx As Color)
        ' Maps a 1-based index onto a fixed palette of 24 colours, wrapping around: kb = 1 and kb
        ' = 25 both give black, and kb = 26 gives green. For kb = 0 the Mod result is −1, no case
        ' matches, and colorx keeps its incoming value.
        Select Case ((kb - 1) Mod 24)
            Case 0
                colorx = Color.Black
            Case 1
                colorx = Color.Green
            Case 2
                colorx = Color.DarkOrange
            Case 3 : colorx = Color.FromArgb(0, 0, 128)      '　暗い青色
            Case 4 : colorx = Color.FromArgb(128, 0, 0)      '　   〃  　赤色
            Case 5 : colorx = Color.FromArgb(192, 99, 0)
            Case 6
                colorx = Color.Violet
            Case 7
                colorx = Color.DarkBlue
            Case 8
                colorx = Color.FromArgb(90, 90, 90)
            Case 9
                colorx = Color.DarkGreen
            Case 10
                colorx = Color.DarkRed
            Case 11
                colorx = Color.Brown
            Case 12 : colorx = Color.FromArgb(0, 128, 99)
            Case 13 : colorx = Color.FromArgb(192, 99, 99)
            Case 14
                colorx = Color.LimeGreen
            Case 15
                colorx = Color.Purple
            Case 16
                colorx = Color.Gray
            Case 17 : colorx = Color.FromArgb(99, 99, 192)
            Case 18 : colorx = Color.FromArgb(160, 128, 0)
            Case 19 : colorx = Color.FromArgb(160, 128, 99)
            Case 20 : colorx = Color.BurlyWood
            Case 21 : colorx = Color.DarkSeaGreen
            Case 22 : colorx = Color.DarkKhaki
            Case 23 : colorx = Color.DarkOrchid
        End Select
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub CoordiChange(ByVal rlenb As Single)
        '座標変換
        Dim i As Integer
        ' Builds view coordinates from model coordinates: model z becomes the vertical view axis,
        ' and model y plus rlenb becomes the depth. PerspecCalc later divides by that depth, so a
        ' node with Ymodel = −rlenb would give a zero divisor. Example: model (1, 2, 3) with rlenb
        ' 10 becomes view (1, 3, 12).
        For i = 1 To Npoint
            Xview(i) = Xmodel(i)
            Yview(i) = Zmodel(i)
            Zview(i) = Ymodel(i) + rlenb
        Next i
    End Sub
    '--------------------------------------------------------------------------------

    Private Sub CrosPoint(ByRef alphab As Single, ByRef beta As Single, ByVal eps As Single,
                          ByVal xbuf() As Single, ByVal ybuf() As Single,
                          ByVal xbufc() As Single, ByVal ybufc() As Single)
        'ベクトルbufに対するcignbufの交点の位置を求める
        'alpha,beta	交点の位置は0～1の間
        '　　　　　　交点がない場合は負値を設定
        Dim a1, a2, b1, b2, l0, l2, eps2, xx, yy, fx0, fy0, e0, f0, g0, b0, c0 As Single
        ' Tests whether segment 1 (xbuf, ybuf, points 1 and 2) and segment 2 (xbufc, ybufc) meet.
        ' On success, alphab and beta are the fractions along each segment from its first point to
        ' the crossing, each within 0..1 up to the tolerance. Otherwise alphab stays −1 and beta
        ' is not touched. eps is a length tolerance, and eps² is used for products of lengths.
        alphab = -1.0#
        eps2 = eps * eps
        ' Each line is written as a·x + b·y = f with (a, b) normal to the segment, so l0 and l2
        ' are the segment lengths.
        a1 = ybuf(2) - ybuf(1)                   '　直線１の式の定数
        b1 = -(xbuf(2) - xbuf(1))
        l0 = Math.Sqrt(a1 * a1 + b1 * b1)
        a2 = ybufc(2) - ybufc(1)                 '　直線２の式の定数
        b2 = -(xbufc(2) - xbufc(1))
        l2 = Math.Sqrt(a2 * a2 + b2 * b2)
        ' A segment shorter than eps has no usable direction and counts as no crossing.
        If l0 < eps Or l2 < eps Then Exit Sub
        ' A horizontal segment 1 against a vertical segment 2 is solved directly: the crossing is
        ' (x of segment 2, y of segment 1). A product (p − p1)(p − p2) below eps² means p lies
        ' between the two ends. Example: (0,0)–(2,0) and (1,−1)–(1,1) give the crossing (1,0),
        ' alphab = 0.5 and beta = 0.5.
        If Math.Abs(a1) < eps And Math.Abs(b2) < eps Then
            xx = xbufc(1)
            yy = ybuf(1)
            b1 = xx - xbuf(1)
            b2 = yy - ybufc(1)
            b0 = b1 * (xx - xbuf(2))
            c0 = b2 * (yy - ybufc(2))
            If b0 < eps2 And c0 < eps2 Then
                alphab = Math.Abs(b1) / l0
                beta = Math.Abs(b2) / l2
            End If
            Exit Sub
        ElseIf Math.Abs(b1) < eps And Math.Abs(a2) < eps Then
            ' Mirror case: a vertical segment 1 against a horizontal segment 2.
            xx = xbuf(1)
            yy = ybufc(1)
            b1 = yy - ybuf(1)
            b2 = xx - xbufc(1)
            b0 = b1 * (yy - ybuf(2))
            c0 = b2 * (xx - xbufc(2))
            If b0 < eps2 And c0 < eps2 Then
                alphab = Math.Abs(b1) / l0
                beta = Math.Abs(b2) / l2
            End If
            Exit Sub
        End If
        fx0 = a1 * xbuf(1) + b1 * ybuf(1)
        fy0 = a2 * xbufc(1) + b2 * ybufc(1)
        ' g0 is the determinant of the two normals. When it is near zero the lines are parallel,
        ' and no crossing is reported, even for overlapping collinear segments.
        g0 = (a1 * b2 - b1 * a2)
        If Math.Abs(g0) <= eps2 Then Exit Sub
        ' Cramer's rule gives the intersection of the two infinite lines. The between-ends tests
        ' that follow then require it to lie within both segments.
        xx = (fx0 * b2 - fy0 * b1) / g0
        yy = (fy0 * a1 - fx0 * a2) / g0
        b1 = xx - xbuf(1)
        b2 = yy - ybuf(1)
        b0 = b1 * (xx - xbuf(2))
        c0 = b2 * (yy - ybuf(2))
        If b0 >= eps2 Or c0 >= eps2 Then Exit Sub
        e0 = xx - xbufc(1)
        f0 = yy - ybufc(1)
        b0 = e0 * (xx - xbufc(2))
        c0 = f0 * (yy - ybufc(2))
        If b0 >= eps2 Or c0 >= eps2 Then Exit Sub
        ' Each fraction is the distance from the segment's first point divided by the segment
        ' length.
        alphab = Math.Sqrt(b1 * b1 + b2 * b2) / l0
        beta = Math.Sqrt(e0 * e0 + f0 * f0) / l2
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub DampErrorCheck(ByRef kh As Integer)
        'kh：チェック結果　０：正常　１：異常
        '  NPvib,KPdamp(,), Ndamp, Npoint
        '     I				O　　　　　I
        Dim i, j, kpx As Integer
        ' Checks the dampers in order and stops at the first problem. kh = 1 when the first node
        ' is outside 1..Npoint, or when the second node is positive but above Npoint. kh = 2 when
        ' the fourth value is zero or negative. kh = 0 when every damper passes.
        kh = 0
        For i = 1 To Ndamp
            For j = 1 To 2
                kpx = KPdamp(i, j)
                ' For j = 1 any out-of-range value fails. For j = 2 the first factor needs kpx >
                ' 0, so only a value above Npoint fails.
                If (j = 1 Or kpx > 0) AndAlso (kpx <= 0 Or kpx > Npoint) Then
                    kh = 1
                    Exit Sub
                End If
            Next j
            ' Column 4 is checked only after both node numbers of this damper have passed.
            If DataDamp(i, 4) <= 0 Then
                kh = 2
                Exit Sub
            End If
        Next i
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub DataStoreCheck(ByRef ix As Integer)
        'データ変更後に保存したかどうかを確認
        Dim smx As String
        ' ix holds the MsgBox answer (MsgBoxResult.Yes or No) when a change is pending. A No
        ' leaves KdataChange set, so the next check asks again. The prompt names the file held in
        ' Fm.
        ix = 0
        If KdataChange > 0 Then
            smx = Fm & "ファイルが変更されていますが、保存なしでよいですか？"
            ix = MsgBox(smx, MsgBoxStyle.YesNo, "データ変更の警告")
            ' A Yes discards the change flag. ix stays 0 when nothing was changed.
            If ix = MsgBoxResult.Yes Then KdataChange = 0
        End If
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub Dfile2InputU(ByVal fxx As String)
        'Bars3VRで用いるデータの入力	統合データファイルからの入力
        '　　　　　　　　　　　　　　　　　　　　　　　　UTF-8
        'Nmi = 0, MK型
        'Nmi = 1, MCK型
        Dim i, j, k, j2, ia, ib, ic, nx, ny, n3, nkind, nelmatx As Integer
        Dim s As String
        Dim c() As String
        ' Loads the structure file into the shared model arrays. It checks the header and reads
        ' the title, then eleven "label,value" count lines. After those come the element, node,
        ' boundary, material, force, surface-load, spring and gravity sections, in that fixed
        ' order. Each count sizes its arrays before its section is read, so the counts must agree
        ' with the data lines. The reader is closed on both header-check exits and at the end.
        Dim sr As New IO.StreamReader(fxx)
        c = sr.ReadLine.Split(","c)
        ' Field 0 must be the program-name label and field 1 the expected program name. On either
        ' mismatch a message is shown and no shared value has been changed yet.
        If c(0) <> "プログラム名" Then
            MsgBox("本ソフトのUTF-8データファイルとは違います！", MsgBoxStyle.OkOnly, "データエラー")
            sr.Close()
            Exit Sub
        End If
        If c(1) <> "Bars3D" Then
            MsgBox("データファイルが違います！", MsgBoxStyle.OkOnly, "データエラー")
            sr.Close()
            Exit Sub
        End If
        Title = sr.ReadLine
        '------------------------　Z T type
        c = sr.ReadLine.Split(","c)
        Ntype = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        Npoint = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        Nelem = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        Nbound = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        Nmat = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        Nforce = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        Nsurf = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        Nspring = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        KindGrav = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        Ndim = CInt(c(1))                                '節点の自由度
        c = sr.ReadLine.Split(","c)
        Mprop = CInt(c(1))                               '材料定数
        '-----------------------　各要素の節点番号、材料番号
        ReDim KindElem(Nelem)                            '要素（IE)番号から、要素の種類（1～2）を設定
        ' ReDim discards earlier contents, so loading a second model leaves nothing of the first
        ' in these arrays.
        ReDim NNelem(Nelem, 2)  '要素（IE)番号、番目から、要素と節点数を設定
        ReDim NumMat(Nelem)
        ReDim CosYBar(Nelem, 3)  '要素局所座標系ｙ軸の方向余弦
        ReDim AngleYBar(Nelem)
        '------------------------------------　節点座標
        ReDim Xdata(Npoint)
        ReDim Ydata(Npoint)
        ReDim Zdata(Npoint)
        '----------------------------------　拘束条件
        ReDim Nrest(Nbound)
        ReDim Jdirect(Nbound, 6)
        ReDim Vdirect(Nbound, 6)
        '----------------------------------　材料データ
        ReDim DataMat(Nmat, Mprop)
        '----------------------------------　節点荷重
        ReDim KPforce(Nforce)
        ReDim Force(Nforce, 6)
        '----------------------------------　面荷重
        ReDim KEsurf(Nsurf)
        '----------------------------------　バネ
        ReDim KPspring(Nspring, 2)
        ReDim Cspring(Nspring, 3)
        ReDim Fspring(Nspring, 3)
        '----------------------------------　面荷重
        ReDim PnormYB(Nsurf)
        ReDim PnormZB(Nsurf)
        ReDim Ptang(Nsurf)
        Dim sd As String
        ' Section header lines are read into sd and ignored.
        sd = sr.ReadLine
        ' Ntype below 3 has no element-kind field: material, both nodes and the angle sit in
        ' fields 1–4, and KindElem stays 0. Otherwise kind, material, nodes and angle occupy
        ' fields 1–5.
        If Ntype < 3 Then
            For ia = 1 To Nelem
                c = sr.ReadLine.Split(","c)
                NumMat(ia) = CInt(c(1))
                For nx = 1 To 2
                    NNelem(ia, nx) = CInt(c(nx + 1))
                Next nx
                AngleYBar(ia) = CSng(c(4))
            Next ia
        Else
            For ia = 1 To Nelem
                c = sr.ReadLine.Split(","c)
                KindElem(ia) = CInt(c(1))
                NumMat(ia) = CInt(c(2))
                For nx = 1 To 2
                    NNelem(ia, nx) = CInt(c(nx + 2))
                Next nx
                AngleYBar(ia) = CSng(c(5))
            Next ia
        End If
        sd = sr.ReadLine
        For ia = 1 To Npoint
            c = sr.ReadLine.Split(","c)
            Xdata(ia) = CSng(c(1))
            Ydata(ia) = CSng(c(2))
            Zdata(ia) = CSng(c(3))
        Next ia
        If Nbound > 0 Then
            ' The length of the boundary header line picks the layout: fewer than 10 characters
            ' means the multi-line layout, and anything longer the single-line one.
            If Len(sr.ReadLine) < 10 Then
                ' Multi-line layout: the restraint value is field 3 of the node's first line. The
                ' translational code/value pairs follow on the next line at fields 1/3, 5/7 and
                ' 9/11. For Ndim > 3, the rotational pairs repeat that pattern on a third line.
                For ia = 1 To Nbound
                    c = sr.ReadLine.Split(","c)
                    Nrest(ia) = CInt(c(3))
                    c = sr.ReadLine.Split(","c)
                    For nx = 1 To 3
                        ic = 4 * (nx - 1)
                        Jdirect(ia, nx) = CInt(c(ic + 1))
                        Vdirect(ia, nx) = CSng(c(ic + 3))
                    Next nx
                    If Ndim > 3 Then
                        c = sr.ReadLine.Split(","c)
                        For nx = 4 To Ndim
                            ic = 4 * (nx - 4)
                            Jdirect(ia, nx) = CInt(c(ic + 1))
                            Vdirect(ia, nx) = CSng(c(ic + 3))
                        Next nx
                    End If
                Next ia
            Else
                ' Single-line layout: the restraint value is in field 1, then the code and value
                ' for degree nx in fields 2·nx and 2·nx + 1, so Ndim = 6 uses fields 2–13.
                For ia = 1 To Nbound
                    c = sr.ReadLine.Split(","c)
                    Nrest(ia) = CInt(c(1))
                    For nx = 1 To Ndim
                        ic = 2 * nx
                        Jdirect(ia, nx) = CInt(c(ic))
                        Vdirect(ia, nx) = CSng(c(ic + 1))
                    Next nx
                Next ia
            End If
        End If
        ' The material header is read even when Nmat is zero. Each row holds Mprop values in
        ' fields 1..Mprop.
        sd = sr.ReadLine
        For ia = 1 To Nmat
            c = sr.ReadLine.Split(","c)
            For nx = 1 To Mprop
                DataMat(ia, nx) = CSng(c(nx))
            Next nx
        Next ia
        '　　　　　　　------------　節点荷重　
        If Nforce > 0 Then
            ' The force, surface-load, spring and gravity sections have a header line only when
            ' their count is positive. A zero count means the section is absent from the file.
            sd = sr.ReadLine
            For ia = 1 To Nforce
                c = sr.ReadLine.Split(","c)
                KPforce(ia) = CInt(c(1))
                For nx = 1 To Ndim
                    Force(ia, nx) = CSng(c(nx + 1))
                Next nx
            Next ia
        End If
        '　　　　　　　------------　面荷重 
        If Nsurf > 0 Then
            sd = sr.ReadLine
            For ia = 1 To Nsurf
                c = sr.ReadLine.Split(","c)
                KEsurf(ia) = CInt(c(1))
                PnormYB(ia) = CSng(c(2))
                PnormZB(ia) = CSng(c(3))
                Ptang(ia) = CSng(c(4))
            Next ia
        End If
        '　　　　　　　------------　バネ
        If Nspring > 0 Then
            sd = sr.ReadLine
            For ia = 1 To Nspring
                ' Spring rows hold the two nodes in fields 1–2, then a pair per direction nx at
                ' fields 2·nx + 1 and 2·nx + 2, that is fields 3–8.
                c = sr.ReadLine.Split(","c)
                For nx = 1 To 2
                    KPspring(ia, nx) = CInt(c(nx))
                Next nx
                For nx = 1 To 3
                    ic = 2 * nx
                    Cspring(ia, nx) = CSng(c(ic + 1))
                    Fspring(ia, nx) = CSng(c(ic + 2))
                Next nx
            Next ia
        End If
        ''　　　　　　　------------　重力加速度
        If KindGrav > 0 Then
            sd = sr.ReadLine
            ' The three gravity multipliers occupy fields 0–2 of a single line, with no label
            ' field.
            c = sr.ReadLine.Split(","c)
            For ia = 1 To 3
                GravMulti(ia) = CSng(c(ia - 1))
            Next ia
        End If
        sr.Close()
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub DfileInputU(ByVal fxx As String)
        'Bars3VibRとのデータインターフェース用データファイルの入力
        'Nmi = 0, MK型
        'Nmi = 1, MCK型
        Dim i, j, k, j2 As Integer
        Dim s As String
        Dim c() As String
        ' Reads the interface file that DfileOutU writes, in the same line order: damper, density,
        ' variable-map, mass-diagonal, damping and vibration-load sections. The field 0 and field
        ' 1 checks work as in Dfile2InputU. Ndim is not read; it is derived from Ntype as 3 for
        ' type 1 and 6 otherwise.
        Dim sr As New IO.StreamReader(fxx)
        c = sr.ReadLine.Split(","c)
        If c(0) <> "プログラム名" Then
            MsgBox("本ソフトのUTF-8データファイルとは違います！", MsgBoxStyle.OkOnly, "データエラー")
            sr.Close()
            Exit Sub
        End If
        If c(1) <> "Bars3VibRes" Then
            MsgBox("データファイルが違います！", MsgBoxStyle.OkOnly, "データエラー")
            sr.Close()
            Exit Sub
        End If
        c = sr.ReadLine.Split(","c)
        Fstruct = c(1)
        Title = sr.ReadLine                              'title
        c = sr.ReadLine.Split(","c)
        Ntype = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        Npoint = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        KindVEqua = CInt(c(1))
        ' With KindVEqua = 0 the file has no damping lines, so the damping kind and damper count
        ' are forced to zero.
        If KindVEqua = 0 Then
            KindDamp = 0
            Ndamp = 0
        Else
            c = sr.ReadLine.Split(","c)
            KindDamp = CInt(c(1))
            c = sr.ReadLine.Split(","c)
            Ndamp = CInt(c(1))                           'number DAMPER
        End If                                           'VIBRES2用
        c = sr.ReadLine.Split(","c)
        KAnal = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        Kboundfree = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        Norder = CInt(c(1))


        c = sr.ReadLine.Split(","c)
        Nmat = CInt(c(1))
        ReDim RouMat(Nmat)
        ' NodeMatR and KdispMatR map each matrix variable 1..Norder to its node and its direction.
        ReDim NodeMatR(Norder)
        ReDim KdispMatR(Norder)
        If Ndamp > 0 Then
            ReDim KPdamp(Ndamp, 2)
            ReDim DataDamp(Ndamp, 4)
            sr.ReadLine()
            For i = 1 To Ndamp
                c = sr.ReadLine.Split(","c)
                KPdamp(i, 1) = CInt(c(1))
                KPdamp(i, 2) = CInt(c(2))
                For j = 1 To 4
                    DataDamp(i, j) = CSng(c(j + 2))
                Next j
            Next i
        End If
        sr.ReadLine()
        For i = 1 To Nmat
            c = sr.ReadLine.Split(","c)
            RouMat(i) = CSng(c(1))
        Next i
        sr.ReadLine()
        For i = 1 To Norder
            c = sr.ReadLine.Split(","c)
            NodeMatR(i) = CInt(c(1))
            KdispMatR(i) = CInt(c(2))
        Next i
        ReDim RMmatrix(Norder)
        sr.ReadLine()
        For i = 1 To Norder
            c = sr.ReadLine.Split(","c)
            RMmatrix(i) = CSng(c(1))
        Next i
        ' Damping data is present only when KindVEqua > 0. KindDamp 0 gives two proportional
        ' coefficients on two lines, and KindDamp 1 a header plus Norder diagonal values; any
        ' other KindDamp reads nothing.
        If KindVEqua > 0 Then
            Select Case KindDamp
                Case 0
                    c = sr.ReadLine.Split(","c)
                    CoeffM = CSng(c(1))
                    c = sr.ReadLine.Split(","c)
                    CoeffK = CSng(c(1))
                Case 1
                    ReDim Cmatrix(Norder)
                    sr.ReadLine()
                    For i = 1 To Norder
                        c = sr.ReadLine.Split(","c)
                        Cmatrix(i) = CSng(c(1))
                    Next i
            End Select
        End If
        If Ntype = 1 Then
            Ndim = 3
        Else
            Ndim = 6
        End If
        ' Skips the separator line and the vibration-section header that DfileOutU writes after
        ' the damping data.
        sr.ReadLine()
        sr.ReadLine()
        c = sr.ReadLine.Split(","c)
        NPvib = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        NLvib = CInt(c(1))
        c = sr.ReadLine.Split(","c)
        ' The third vibration line holds the time-mesh count for KAnal = 0 and the load frequency
        ' otherwise.
        If KAnal = 0 Then
            NvibTime = CInt(c(1))
            ReDim FLvibTime(NvibTime, NLvib)
        Else
            FreqLVib = CSng(c(1))
            ReDim DataFreq(NLvib, 2)
        End If
        c = sr.ReadLine.Split(","c)
        KindLvib = CInt(c(1))
        ReDim KPvib(NPvib)
        ReDim JLoadVib(NPvib, Ndim)
        sr.ReadLine()
        For i = 1 To NPvib
            c = sr.ReadLine.Split(","c)
            KPvib(i) = CInt(c(1))
            For j = 1 To Ndim
                JLoadVib(i, j) = CInt(c(j + 1))
            Next j
        Next i
        ' Time histories have NvibTime + 1 rows numbered from 0. Each row carries NLvib values in
        ' fields 1..NLvib.
        If KAnal = 0 Then
            sr.ReadLine()
            For i = 0 To NvibTime
                c = sr.ReadLine.Split(","c)
                For j = 1 To NLvib
                    FLvibTime(i, j) = CSng(c(j))
                Next j
            Next i
        Else
            ' Frequency data: NLvib rows, with amplitude in field 1 and phase in field 2.
            sr.ReadLine()
            For i = 1 To NLvib
                c = sr.ReadLine.Split(","c)
                DataFreq(i, 1) = CSng(c(1))
                DataFreq(i, 2) = CSng(c(2))
            Next i
        End If
        sr.Close()
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub DfileOutU(ByVal fxx As String)
        'Bars3VRで用いるデータのUTF-8ファイル　出力
        'Xdata(),Ydata(),Zdata(),Npoint
        'KindMK,JLoadVib(,),NPvib,NLvib,Now,NvibTime,NvibTime,NvibTime,FLvibTime(,)
        '   RouMat(i), i=1,2,----,Nmat,  NodeMatR(i),KdispMatR(i)  i=1,2,---,Norder
        'RMmatrix(i)   i=1,---,Norder、CMmatrix(i) i=1,---,Norder
        'KindVEqua:0 --> 質量、ば ね　比例制振  1 --> 個別制振
        'KindDamp = 0 --> CoeffM--Rayleigh法における質量減衰係数　CoeffK---剛性減衰係数
        '            1 --> Cmatrix(i)   i = 1, 2, ----, Norder
        Dim a As String = ""
        Dim c As String
        Dim s As String
        Dim i, j, k, iy, iz, kx, op As Integer
        Dim sfx As String
        ' Writes the vibration interface file that DfileInputU reads back. Each header and label
        ' line here matches a line the reader skips or splits, so adding or moving a line breaks
        ' the round trip. Numbers go through Str, which prefixes non-negative values with a space.
        ' A completion message follows the close.
        Dim sw As New IO.StreamWriter(fxx)
        s = "プログラム名,Bars3VibRes"                   'header
        sw.WriteLine(s)
        s = "［Bars3D構造ﾌｧｲﾙ］," & Fstruct
        sw.WriteLine(s)
        sw.WriteLine(Title)
        s = "問題のタイプ," & Str(Ntype)
        sw.WriteLine(s)
        s = "節点数," + Str(Npoint)
        sw.WriteLine(s)
        s = "方程式種類(0:MK型、1:MCK型)," & Str(KindVEqua)
        sw.WriteLine(s)
        ' For KindVEqua = 0 this resets the shared KindDamp and Ndamp, not just the file contents,
        ' so the damper section below is skipped as well.
        If KindVEqua = 0 Then                           '　VIBRES2で追加
            KindDamp = 0
            Ndamp = 0
        Else
            s = "減衰設定区分(0:比例減衰、1:個別設定)," & Str(KindDamp)
            sw.WriteLine(s)
            s = "ダンパー数," & Str(Ndamp)
            sw.WriteLine(s)
        End If
        s = "解析の種類（0:一般応答、1:周波数応答）," & Str(KAnal)
        sw.WriteLine(s)
        s = "境界拘束の解除（0:なし、1:有り）," & Str(Kboundfree)
        sw.WriteLine(s)
        s = "行列の次数," & Str(Norder)
        sw.WriteLine(s)
        s = "材料データ数," & Str(Nmat)
        sw.WriteLine(s)
        If Ndamp > 0 Then
            s = "＜ダンパーデータ＞No.、節点番号1、節点番号2、外部点X、Y、Z、減衰係数"
            sw.WriteLine(s)
            For i = 1 To Ndamp
                s = Str(i) + ",  " + Str(KPdamp(i, 1)) + ",  " + Str(KPdamp(i, 2))
                For j = 1 To 4
                    s = s + ",  " + Str(DataDamp(i, j))
                Next j
                sw.WriteLine(s)
            Next i
        End If
        sw.WriteLine("＜材料の密度＞材料番号、密度")
        For i = 1 To Nmat
            s = Str(i) + ",  " + Str(RouMat(i))
            sw.WriteLine(s)
        Next i
        s = "＜行列の変数番号対応＞変数番号、節点番号、変位方向"
        sw.WriteLine(s)
        For i = 1 To Norder
            s = Str(i) + ",  " + Str(NodeMatR(i))
            s = s + ",  " + Str(KdispMatR(i))
            sw.WriteLine(s)
        Next i
        sw.WriteLine("＜Ｍ行列（質量マトリックス）＞行番号、対角要素")
        For i = 1 To Norder
            s = Str(i) + ",  "
            s = s + Str(RMmatrix(i))
            sw.WriteLine(s)
        Next i
        ' Damping coefficients or the damping diagonal are written only for KindVEqua = 1.
        If KindVEqua = 1 Then
            Select Case KindDamp
                Case 0
                    s = "質量比例の減衰係数," & Str(CoeffM)
                    sw.WriteLine(s)
                    s = "剛性比例の減衰係数," & Str(CoeffK)
                    sw.WriteLine(s)
                Case 1
                    sw.WriteLine("＜Ｃ行列（減衰マトリックス）＞行番号、各要素")
                    For i = 1 To Norder
                        s = Str(i) + ",  "
                        s = s + Str(Cmatrix(i))
                        sw.WriteLine(s)
                    Next i
            End Select
        End If
        c = "-------------------------------------------------------"
        sw.WriteLine(c)
        '------------------------------------------------------------------
        sw.WriteLine("＜振動外力データ＞")
        s = "振動外力の節点数," & Str(NPvib)
        sw.WriteLine(s)
        s = "振動外力の荷重個数," & Str(NLvib)
        sw.WriteLine(s)
        If KAnal = 0 Then
            s = "振動外力の時間メッシュ数," & Str(NvibTime)
            sw.WriteLine(s)
        Else
            s = "振動外力の周波数," & Str(FreqLVib)
            sw.WriteLine(s)
        End If
        s = "振動外力の種類（0:力、1:加速度）," & Str(KindLvib)
        sw.WriteLine(s)
        If Ntype = 1 Then
            s = "No.、節点番号、各方向有無（X、Y、Z）"
        Else
            s = "No.、節点番号、各方向有無（X、Y、Z、θx、θy、θz）"
        End If
        sw.WriteLine(s)
        For i = 1 To NPvib
            s = Str(i) + ",  " + Str(KPvib(i))
            For j = 1 To Ndim
                s = s + ",   " + Str(JLoadVib(i, j))
            Next j
            sw.WriteLine(s)
        Next i
        ' The time-history column header lists one name per loaded direction: a direction letter
        ' followed by the node number, so node 12 loaded in direction 2 gives v12. Rows
        ' 0..NvibTime follow, with NLvib values each.
        If KAnal = 0 Then
            s = "時間No."
            For i = 1 To NPvib
                op = KPvib(i)
                For j = 1 To Ndim
                    kx = JLoadVib(i, j)
                    If kx > 0 Then
                        Select Case j
                            Case 1 : a = "u"
                            Case 2 : a = "v"
                            Case 3 : a = "w"
                            Case 4 : a = "θx"
                            Case 5 : a = "θy"
                            Case 6 : a = "θz"
                        End Select
                        a = a & LTrim(Str(op))
                        s = s & "、" & a
                    End If
                Next j
            Next i
            sw.WriteLine(s)
            For i = 0 To NvibTime
                s = Str(i)
                For j = 1 To NLvib
                    s = s + ",  " + Str(FLvibTime(i, j))
                Next j
                sw.WriteLine(s)
            Next i
        Else
            s = "変位方向、振幅、位相差"
            sw.WriteLine(s)
            ' k counts the loaded directions across all nodes and selects the DataFreq row. Rows
            ' therefore pair with directions in node order, then in direction order.
            k = 0
            For i = 1 To NPvib
                op = KPvib(i)
                For j = 1 To Ndim
                    kx = JLoadVib(i, j)
                    If kx > 0 Then
                        k = k + 1
                        Select Case j
                            Case 1 : a = "u"
                            Case 2 : a = "v"
                            Case 3 : a = "w"
                            Case 4 : a = "θx"
                            Case 5 : a = "θy"
                            Case 6 : a = "θz"
                        End Select
                        s = a & LTrim(Str(op))
                        s = s + ",  " + Str(DataFreq(k, 1))
                        s = s + ",  " + Str(DataFreq(k, 2))
                        sw.WriteLine(s)
                    End If
                Next
            Next
        End If
        sw.Close()
        s = "データをファイルへ保存しました。"
        MsgBox(s, MsgBoxStyle.OkOnly, "ファイル保存完了")
    End Sub
    '--------------------------------------------------------------------------------

    Public Function DispMax(ByVal k1 As Integer, ByRef k2 As Integer, ByRef tdb(,) As Single) As Single
        'k1～k2の範囲の変位の最大値をDispMaxとする
        Dim i, k, ip, j As Integer
        Dim x As Single
        ' Returns the largest absolute displacement component over the end nodes of drawn elements
        ' k1..k2, or 0 when no element in the range is drawn. tdb rows are node numbers and
        ' columns 1–3 the x, y, z components. Example: a node displaced by (0.001, −0.003, 0)
        ' gives 0.003.
        Dim dx As Single = 0
        For i = k1 To k2
            If KdrawElem(i) <= 0 Then
                GoTo lp1
            End If
            For k = 1 To 2
                ip = NNelem(i, k)
                For j = 1 To 3
                    x = Math.Abs(tdb(ip, j))
                    If x > dx Then
                        dx = x
                    End If
                Next j
            Next k
lp1:
        Next i
        DispMax = dx
    End Function
    '--------------------------------------------------------------------------------

    Public Sub DispRateSet(ByRef ratio As Single, ByVal tfdb(,) As Single)
        'DispRatio		変位の倍率
        '変位の倍率を設定する
        'DispRatio		変位の倍率
        'KE1,KE2,Xdata(),Ydata(),Zdata(),Nelem,NNelem(,),KdrawElem()
        '　I I I 　　　　　I　　 I 　I I 　I I I　　　　　I I　　　
        Dim rlenx, dispx As Single
        ' The span comes from the undisplaced coordinates over KE1..KE2, so the scale relates
        ' displacement to model size. AxisCheck also refreshes AxisMin and AxisMax.
        AxisCheck(KE1, KE2, rlenx, Xdata, Ydata, Zdata)
        dispx = DispMax(KE1, KE2, tfdb)
        ' ratio is the displacement-to-span ratio that AdjustRatio turns into a scale. Example:
        ' span 10, largest displacement 0.002, scale 250. Zero displacement gives scale 1.
        ratio = dispx / rlenx
        AdjustRatio(ratio)
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub DispRateAnim(ByRef ratio As Single, ByVal rlen2 As Single)
        'DispRatio		変位の倍率
        '変位の倍率を設定する
        Dim rlenx As Single
        ' Works like DispRateSet, except that rlen2 is supplied as the displacement size instead
        ' of being measured. Example: rlen2 0.01 over a span of 20 gives ratio 0.0005, lx 100 and
        ' scale 100.
        AxisCheck(KE1, KE2, rlenx, Xdata, Ydata, Zdata)
        ratio = rlen2 / rlenx
        AdjustRatio(ratio)
    End Sub
    '--------------------------------------------------------------------------------

    Private Sub DistComp(ByRef ic As Integer, ByVal k1 As Integer, ByVal k2 As Integer)
        '2要素k1-i1、k2-i2に関してKDistFactor=2：i1、i2ともに視点と反対側
        '　　　　　　　　　　　　　　　　　　　　　　　　　　　　=1：片方のみ視点側
        '　　　　　　　　　　　　　　　　　　　　　　　　　　　　=0：i1、i2ともに視点側
        Dim ia, ib, ir, id, i1, i2 As Integer
        Dim r1, r2, de, z1, z2, e1, e2, dx, dx2, d1, d2, dx3, dx4, dx5, k As Single
        Dim rb(2), rbc(2), zb(2), zbc(2) As Single
        ' Decides which of two elements is nearer the eye at the point where they cross on screen.
        ' ic = 0 when element k1 is nearer, 1 when k2 is nearer or they tie, and −1 when their
        ' screen segments do not cross.
        ic = -1
        ia = NNelem(k1, 1)
        ib = NNelem(k1, 2)
        rb(1) = Xscreen(ia)
        zb(1) = Yscreen(ia)
        rb(2) = Xscreen(ib)
        zb(2) = Yscreen(ib)
        dx = rb(1) - rb(2)
        de = zb(1) - zb(2)
        dx2 = dx * dx + de * de
        ir = NNelem(k2, 1)
        id = NNelem(k2, 2)
        rbc(1) = Xscreen(ir)
        zbc(1) = Yscreen(ir)
        rbc(2) = Xscreen(id)
        zbc(2) = Yscreen(id)
        dx = rbc(1) - rbc(2)
        de = zbc(1) - zbc(2)
        dx3 = dx * dx + de * de
        If dx3 > dx2 Then dx2 = dx3
        ' The crossing tolerance is 1/10000 of the longer screen length, so it scales with zoom.
        dx2 = CSng(0.0001 * Math.Sqrt(dx2))
        ' dx3 and d1 receive the fractions along k1 and k2 at the crossing; dx3 is −1 when there
        ' is none.
        Call CrosPoint(dx3, d1, dx2, rb, zb, rbc, zbc)
        If dx3 >= 0 Then
            d2 = 1.0# - dx3
            ' The crossing point is interpolated in model space on each element. Its squared
            ' distance is then measured from the point (0, −Rlenmodel, Eyeh) in model coordinates.
            r1 = d2 * Xmodel(ia) + dx3 * Xmodel(ib)
            z1 = d2 * Ymodel(ia) + dx3 * Ymodel(ib) + Rlenmodel
            e1 = d2 * Zmodel(ia) + dx3 * Zmodel(ib) - Eyeh
            dx4 = r1 * r1 + z1 * z1 + e1 * e1
            d2 = 1.0# - d1
            r2 = d2 * Xmodel(ir) + d1 * Xmodel(id)
            z2 = d2 * Ymodel(ir) + d1 * Ymodel(id) + Rlenmodel
            e2 = d2 * Zmodel(ir) + d1 * Zmodel(id) - Eyeh
            dx5 = r2 * r2 + z2 * z2 + e2 * e2
            If dx4 < dx5 Then
                ic = 0
            Else
                ic = 1
            End If
        End If
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub DrawFocusRect(ByRef gr As Graphics)
        Dim rect As Rectangle
        Dim pt1, PT2 As Point
        ' Draws the drag rectangle from the two mouse points. The corners are sorted per axis, so
        ' width and height are never negative whichever way the drag went; coordinates are rounded
        ' with CInt.
        If Xmouse(1) <= Xmouse(2) Then
            pt1.X = CInt(Xmouse(1))
            PT2.X = CInt(Xmouse(2))
        Else
            pt1.X = CInt(Xmouse(2))
            PT2.X = CInt(Xmouse(1))
        End If
        If Ymouse(1) <= Ymouse(2) Then
            pt1.Y = CInt(Ymouse(1))
            PT2.Y = CInt(Ymouse(2))
        Else
            pt1.Y = CInt(Ymouse(2))
            PT2.Y = CInt(Ymouse(1))
        End If
        rect.X = pt1.X
        rect.Y = pt1.Y
        rect.Width = PT2.X - pt1.X
        rect.Height = PT2.Y - pt1.Y
        gr.DrawRectangle(Pens.DarkGray, rect)
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub DrawScale(ByVal dpixb As Single, ByVal dpiyb As Single, ByVal xlen As Single, ByVal ylen As Single, ByVal xmin As Single, ByVal xmax As Single, ByVal ymin As Single, ByVal ymax As Single)
        'Cfix = DPIY / DPIX		アスペクト比
        'XYscale								スケール設定値
        Dim rxb, byb As Single
        Dim rx, bx, ry, by As Single
        ' Picks XYscale, in pixels per model unit, so that a region of rx by ry units fits in xlen
        ' by ylen pixels. The DPI ratio is applied to one axis depending on Cfix, and the smaller
        ' of the two candidate scales wins. Example: Cfix 1, xlen 600, ylen 400, rx 10 and ry 5
        ' give 60 and 80, so XYscale = 60.
        Cfix = dpiyb / dpixb
        rx = xmax - xmin                                 'スクリーン座標上での領域の大きさ(ｘ方向)
        ry = ymax - ymin                                 'スクリーン座標上での領域の大きさ(ｙ方向)
        If Cfix < 1.0 Then
            If rx <> 0 Then
                rxb = xlen / rx
            End If
            If ry <> 0.0 Then
                byb = ylen / ry / Cfix
            End If
        Else
            If rx <> 0 Then
                rxb = Cfix * xlen / rx
            End If
            If ry <> 0.0 Then
                byb = ylen / ry
            End If
        End If
        ' A zero-width region uses the y scale alone, and a zero-height one the x scale. If both
        ' are zero, XYscale becomes 0, since byb was never set.
        If rx = 0 Then
            XYscale = byb
        ElseIf ry = 0.0 Then
            XYscale = rxb
        Else
            If byb < rxb Then
                XYscale = byb
            Else
                XYscale = rxb
            End If
        End If
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub Elem3DPrep()
        '3次元関連配列の設定
        Dim i As Integer
        ' Sizes the projection arrays for the current Npoint and Nelem, marks every element drawn,
        ' and sets KE1..KE2 to all elements. Must run after a model is loaded and before the
        ' bounding, sorting and projection routines that index these arrays. Rlenmax and
        ' DistFactor are reset to 0.
        ReDim KdrawElem(Nelem)
        ReDim Xmodel(Npoint), Ymodel(Npoint), Zmodel(Npoint)
        ReDim Xscreen(Npoint), Yscreen(Npoint)
        ReDim Xview(Npoint), Yview(Npoint), Zview(Npoint)
        KE1 = 1
        KE2 = Nelem
        KnumSize = 8                                     '要素番号文字の大きさ　8付近
        For i = KE1 To KE2
            KdrawElem(i) = 1
        Next i
        Rlenmax = 0.0#
        DistFactor = 0.0#
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub ElemSearch(ByRef k1 As Integer, ByRef k2 As Integer, ByRef xsb() As Single, ByRef ysb() As Single)
        '要素の選択が行われた場合、要素の節点が選択された2つの点の間にあるかどうかを調べ
        'それがある要素のうち一番手前と奥にあるものの要素番号をk1と　k2に設定する
        'どの要素にも含まれないときは、k1=0とする
        '　Xscreen(), Yscreen(), Xmouse(), Ymouse(), KdrawElem(), Nelem, Npoint, NPgraph, NNelem(,)
        Dim p, i, j, ip As Integer
        ' An element stays drawn only if both end nodes lie inside x ∈ [Xmouse(1), Xmouse(2)] and
        ' y ∈ [Ymouse(2), Ymouse(1)], in the coordinates of xsb and ysb; any node outside clears
        ' its flag. k1 and k2 become the smallest and largest element numbers kept. The bounds are
        ' used as given, so the two points must already be ordered this way.
        Dim kmin, kmax As Integer
        Dim xx, cf, c, rc0 As Single
        Dim kcheck2() As Integer
        ' kcheck2 saves the draw flags so that a selection that finds nothing can be undone.
        ReDim kcheck2(Nelem)
        p = 0
        For i = 1 To Nelem
            kcheck2(i) = KdrawElem(i)
            If KdrawElem(i) <= 0 Then
                GoTo lp1
            End If
            For j = 1 To 2
                ip = NNelem(i, j)
                rc0 = Xmouse(1)
                'Condition1: x軸の座標の成分
                xx = xsb(ip) - rc0
                c = xsb(ip) - Xmouse(2)
                If xx >= 0 And c <= 0 Then
                    'Condition2: y軸の成分
                    '	選択された2点と比較
                    cf = ysb(ip) - Ymouse(2)
                    c = ysb(ip) - Ymouse(1)
                    If cf >= 0.0# And c <= 0.0# Then
                        ' Reaching j = 2 means node 1 already passed, so both ends of the element
                        ' are inside.
                        If j = 2 Then
                            'Condition3:選択した節点2点とも、index  iの要素に含まれる場合
                            KdrawElem(i) = 1
                            If p = 0 Then
                                p = 1
                                kmin = i
                                kmax = i
                            Else
                                '手前にあるかどうかを調べる
                                If i < kmin Then
                                    kmin = i
                                ElseIf i > kmax Then
                                    kmax = i
                                End If
                            End If
                        End If
                    Else
                        KdrawElem(i) = 0
                        Exit For
                    End If
                Else
                    KdrawElem(i) = 0
                    Exit For
                End If
            Next j
lp1:
        Next i
        k1 = kmin
        k2 = kmax
        ' kmin is still 0 only when nothing matched, since element numbers start at 1. The saved
        ' flags are then restored, leaving the view unchanged.
        If k1 = 0 Then
            For i = 1 To Nelem
                KdrawElem(i) = kcheck2(i)
            Next i
        End If
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub ElemSort(ByVal k1 As Integer, ByVal k2 As Integer)
        'KdrawElem() k1～k2において0でない要素を奥から手前の順に並べる
        'Selection sort
        '－－－－－－－－－－
        Dim i, i1, i2, j, js, kr, nr As Integer
        ' Orders the drawn elements of k1..k2 for back-to-front drawing. The first pass counts
        ' them and sizes KEorder, and the second fills it in element-number order. The third
        ' compares each slot with every later one through DistComp and swaps when the earlier
        ' element is nearer. Only pairs whose screen segments cross can swap. Projection must be
        ' done first, because DistComp reads Xscreen and Yscreen.
        NEdraw = 0
        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                NEdraw += 1
            End If
        Next i
        ReDim KEorder(NEdraw)
        kr = 0
        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                kr += 1
                KEorder(kr) = i
            End If
        Next i
        For i = 1 To NEdraw - 1
            i1 = KEorder(i)
            For j = i + 1 To NEdraw
                i2 = KEorder(j)
                DistComp(js, i1, i2)
                If js = 0 Then
                    KEorder(i) = i2
                    KEorder(j) = i1
                    ' The element now in slot i becomes the reference for the remaining
                    ' comparisons of this pass.
                    i1 = i2
                End If
            Next
        Next
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub FileName(ByVal fxx As String, ByRef fxb As String)
        'fxxからfxbを求める
        Dim n As Integer
        ' The name is cut at the last dot of its file part. Example: "C:\work.v2\m.dat" becomes
        ' "C:\work.v2\m".
        n = InStrRev(fxx, ".")
        ' A name with no dot after its last separator, such as "C:\a.b\readme", is returned
        ' unchanged.
        If n > InStrRev(fxx, "\") And n > InStrRev(fxx, "/") Then
            fxb = Left(fxx, n - 1)
        Else
            fxb = fxx
        End If
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub MatErrorCheck(ByRef i As Integer, ByRef j As Integer, ByRef kh As Integer)
        '材料のデータにエラーがある場合それを調べる
        '			Nmat,Mprop,Ntype,DataMat(,)
        '　　　　　　O　 O　　I　　I　　 I
        'kh –1:異常	0:正常 -1: 値が異常
        Dim kz, ima, x As Integer
        Dim dx As Single
        ' Checks every material property that must be positive and stops at the first one that is
        ' zero or negative, leaving kh = −1 and i, j at its material and property numbers.
        ' Otherwise kh = 0. For Ntype = 1 the checked properties are 1, 2, 4, 12 and 13; for other
        ' types, every property except 3.
        kh = 0
        For i = 1 To Nmat
            For j = 1 To Mprop
                dx = DataMat(i, j)
                kz = 0
                If Ntype = 1 Then
                    If j < 5 And j <> 3 Then
                        kz = 1
                    ElseIf j = 12 Or j = 13 Then
                        kz = 1
                    End If
                Else
                    If j <> 3 Then
                        kz = 1
                    End If
                End If
                If kz > 0 Then
                    If dx <= 0 Then
                        kh = -1
                        Exit Sub
                    End If
                End If
            Next j
        Next i
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub ModelTrans(ByVal nb As Integer, ByRef xbuf() As Single, ByRef ybuf() As Single, ByRef zbuf() As Single)
        'TransMat(,) 座標変換　　I
        '座標変換の操作
        Dim i, k, j As Integer
        Dim ds As Single
        Dim xc(3) As Single
        ' Applies rows 1–3 of TransMat, with column 4 as the offset, to points 1..nb in place.
        ' Each point is copied into xc first, because xbuf(i) is overwritten before y and z are
        ' computed from the original x.
        For i = 1 To nb
            xc(1) = xbuf(i)
            xc(2) = ybuf(i)
            xc(3) = zbuf(i)
            For k = 1 To 3
                ds = 0.0
                For j = 1 To 3
                    ds = ds + TransMat(k, j) * xc(j)
                Next j
                ds = ds + TransMat(k, 4)
                Select Case k
                    Case 1
                        xbuf(i) = ds
                    Case 2
                        ybuf(i) = ds
                    Case 3
                        zbuf(i) = ds
                End Select
            Next k
        Next i
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub MouseCalc()
        'Xmouse(2),Xmouse(2),Y座標値の計算
        Dim i As Integer
        Dim xx, x, yy, y As Single
        ' Inverse of XYCalc: turns both drag points into plot coordinates in place, so a second
        ' call would convert them again. The Cfix branch matches the one DrawScale used. Example:
        ' Cfix 1, Xlower 20, XYscale 50 and XaxisMin 0 map pixel x 120 to 2.
        For i = 1 To 2
            xx = Xmouse(i)
            yy = Ymouse(i)
            If Cfix < 1.0# Then
                x = (xx - Xlower) / XYscale + XaxisMin
                y = (Yupper - yy) / XYscale / Cfix + YaxisMin
            Else
                x = Cfix * (xx - Xlower) / XYscale + XaxisMin
                y = (Yupper - yy) / XYscale + YaxisMin
            End If
            Xmouse(i) = x
            Ymouse(i) = y
        Next
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub MouseCalcS(ByVal xa As Single, ByRef xb As Single, ByVal ya As Single, ByRef yb As Single)
        '　Xmouse(2),Xmouse(2)の座標計算
        If Cfix < 1.0# Then
            ' Single-point form of MouseCalc, returning its result in xb and yb. With Cfix 1,
            ' Yupper 400, XYscale 50 and YaxisMin 0, pixel y 250 maps to 3.
            xb = (xa - Xlower) / XYscale + XaxisMin
            yb = (Yupper - ya) / XYscale / Cfix + YaxisMin
        Else
            xb = Cfix * (xa - Xlower) / XYscale + XaxisMin
            yb = (Yupper - ya) / XYscale + YaxisMin
        End If
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub MousePointSearch(ByVal k1 As Integer, ByVal k2 As Integer, ByRef kp As Integer, ByVal xb As Single, ByVal yb As Single, ByRef xmb() As Single, ByRef ymb() As Single)
        '入力：k1～k2の範囲の要素内でmouse入力の座標xb,ybに一番近い節点KPを探す
        '			　　　　　　　mouse入力座標xb,yb
        '			　　　　　　　　Kdraw(),NNelem(,),Xmodel(), Ymodel(),Nmodel(),Ymodel(),Nelem
        Dim i, j, k As Integer
        Dim a, b, c, dx, dy, d As Single
        Dim kcheck(Npoint) As Integer
        ' Finds the node nearest (xb, yb) among the end nodes of drawn elements k1..k2, comparing
        ' squared distances in the coordinates of xmb and ymb; kp = 0 means no drawn element in
        ' range. kcheck makes a node shared by several elements get measured once. On a tie, the
        ' node seen first is kept.
        kp = 0
        For i = k1 To k2
            If KdrawElem(i) <= 0 Then
                GoTo lp1
            End If
            For j = 1 To 2
                k = NNelem(i, j)
                If kcheck(k) = 0 Then
                    kcheck(k) = 1
                    dx = xmb(k) - xb
                    dy = ymb(k) - yb
                    d = dx * dx + dy * dy
                    ' The first candidate becomes the best through kp = 0, so c needs no starting
                    ' value.
                    If kp = 0 Or d < c Then
                        kp = k
                        c = d
                    End If
                End If
            Next j
lp1:
        Next i
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub NvarPDSet()
        '目的：節点の自由度（Npoint)、最初（LrD)と最後（LrF)の通し番号、節点と通し番号の対応表（Nodemb(i)=節点番号、Kdispmb(i)=変位方向）を設定する
        '	     　　I　　　　　　　　　    　　　	O　　　O　　  O　　　　  O　　　　　　O
        Dim i, j, k, l, m, n As Integer
        ' Gives each node 3 degrees of freedom, raised to 6 for both end nodes of any element
        ' whose KindElem exceeds 1, then numbers the variables node by node. For each variable,
        ' Nodemb holds its node and Kdispmb its direction. NvarPD, LrD, Nodemb and Kdispmb must
        ' already be large enough. Example: node 1 with 3 and node 2 with 6 give LrD = 1, 4, and
        ' variables 4–9 belong to node 2 with directions 1–6.
        For i = 1 To Npoint
            NvarPD(i) = 3
        Next i
        For i = 1 To Nelem
            If KindElem(i) > 1 Then
                For j = 1 To 2
                    k = NNelem(i, j)
                    NvarPD(k) = 6
                Next j
            End If
        Next i
        'Nodemb()等を設定する
        j = 0
        For i = 1 To Npoint
            k = NvarPD(i)
            l = 0
            LrD(i) = j + 1
            For m = 1 To k
                j = j + 1
                l = l + 1
                Nodemb(j) = i
                Kdispmb(j) = l
            Next m
        Next i
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub OptFileIn()
        'メニュー情報をメニューファイルから取り込む
        Dim fromFile As IO.StreamReader
        Dim Fxx As String = DirOpen + "\Bars3VRMenu.tmp"
        ' Restores three menu settings from the menu file in DirOpen, one per line, parsed with
        ' Val. A missing or unreadable file is ignored and the current values stay.
        Try
            fromFile = New IO.StreamReader(Fxx)
            KdataBackup = CInt(Val(fromFile.ReadLine))
            Kscreen = CInt(Val(fromFile.ReadLine))
            MultiColor = CInt(Val(fromFile.ReadLine))
            fromFile.Close()
        Catch
        End Try
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub OptFileOut()
        'メニュー情報をメニューファイルへ書き込む
        Dim toFile As IO.StreamWriter
        Dim Fxx As String = DirOpen + "\Bars3VRMenu.tmp"
        ' Writes the three values in the order OptFileIn reads them back.
        toFile = New IO.StreamWriter(Fxx)
        toFile.WriteLine(KdataBackup)
        toFile.WriteLine(Kscreen)
        toFile.WriteLine(MultiColor)
        toFile.Close()
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub PerspecCalc(ByVal k1 As Integer, ByVal k2 As Integer, ByVal rlenscreen As Single, ByRef xvbuf() As Single, ByRef yvbuf() As Single, ByRef zvbuf() As Single, ByRef xsbuf() As Single, ByRef ysbuf() As Single)
        'スクリーン座標系への変換
        Dim i, ia, j As Integer
        Dim sh As Single
        Dim kcheck() As Integer
        ReDim kcheck(Npoint)
        ' kcheck makes shared nodes computed once. Nodes on no drawn element keep their
        ' earlier screen values.
        For i = k1 To k2
            If KdrawElem(i) <= 0 Then Continue For
            For j = 1 To 2
                ia = NNelem(i, j)
                If kcheck(ia) = 0 Then
                    ' Perspective division: screen x = rlenscreen·x/z and screen y = rlenscreen·(y
                    ' − Eyeh)/z. Example: rlenscreen 1000, view point (2, 5, 20) and Eyeh 1 give
                    ' (100, 200). A zero depth cannot be divided.
                    sh = rlenscreen / zvbuf(ia)
                    xsbuf(ia) = sh * xvbuf(ia)
                    ysbuf(ia) = sh * (yvbuf(ia) - Eyeh)
                    kcheck(ia) = 1
                End If
            Next j
        Next i
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub ResFileScan(ByVal ii As Integer)
        '変位のデータシートから変位算出時間調査（Kstart--->Nspan）
        'Iy  1次モード周波数
        'Iz  1～Iyの間の最終ステップまでの整数（時間調査でスキャンし以降時間調査はなし）
        Dim i As Integer
        ' File-number counterpart of ResFileScanU for file ii. It reads until the displacement
        ' marker, then steps past the same three blocks of Npoint, 2·Nelem and Npoint lines, with
        ' the header reads in between.
        Dim dx As String = ""
        Do
            Input(ii, dx)
        Loop While dx <> "＜変位データ＞"                '"dis,displacement"の行を探す
        Input(ii, dx)                                    '"No.,time(sec),half-Vibration"

        For i = 1 To Npoint
            dx = LineInput(ii)
        Next

        Input(ii, dx)                                    '"＜速度データ＞"
        Input(ii, dx)                                    '"No.,time(sec),half-Vibration"
        Input(ii, dx)                                    '"VXdata,Vydata,Vzdata"

        For i = 1 To 2 * Nelem
            dx = LineInput(ii)
        Next

        Input(ii, dx)                                    'vmis
        Input(ii, dx)                                    'time, stressmin,stressmax
        Input(ii, dx)                                    'Smisdata

        For i = 1 To Npoint
            dx = LineInput(ii)
        Next

    End Sub
    '--------------------------------------------------------------------------------

    Public Sub ResFileScanU(ByVal sr As IO.StreamReader)
        '変位のデータシートから変位算出時間調査（Kstart--->Nspan）
        'Iy  1次モード周波数
        'Iz  1～Iyの間の最終ステップまでの整数（時間調査でスキャンし以降時間調査はなし）
        Dim i As Integer
        Dim ln As String
        ' After this routine the reader is just past the stress block: Npoint displacement lines,
        ' 2·Nelem velocity lines and Npoint stress lines. Without the marker it stops at end of
        ' file, and the caller's next read fails.
        Do
            ln = sr.ReadLine
        Loop Until ln = "＜変位データ＞" Or ln Is Nothing
        ' Header lines are consumed without checking their text, so the block layout must match
        ' exactly.
        sr.ReadLine()                                    '"No., mode No., step No.,Time(sec),VIBRES1,VIBRES2"

        For i = 1 To Npoint
            sr.ReadLine()
        Next

        sr.ReadLine()                                    '"速度データ"
        sr.ReadLine()                                    '"No., mode No., step No.,Time(sec)"
        sr.ReadLine()                                    '"VXdata, Vydata, Vzdata"

        For i = 1 To 2 * Nelem
            sr.ReadLine()
        Next
        sr.ReadLine()                                    '"Sdatamin,Sdatamax, time"
        sr.ReadLine()                                    '"Time, stressmin, stressmax"
        sr.ReadLine()                                    '"Smisdata"

        For i = 1 To Npoint
            sr.ReadLine()
        Next
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub RotateCalc(ByVal kind As Integer, ByRef theta As Single)
        'マウスによる回転操作の方向を求める
        '	Xmouse(), Ymouse(), Kind, NrotateTheta
        '          I   I      I0   I0
        Dim i As Integer
        Dim dx, dy, theta0, kdir As Integer
        Dim dr As Single
        ' dx and dy are Integer, so the drag offsets are rounded before they are used.
        dx = Xmouse(2) - Xmouse(1)
        dy = Ymouse(2) - Ymouse(1)
        ' Each kind accepts drags in two opposite quadrants and gives them opposite signs. A drag
        ' in the other two quadrants sets kind to 0 for the caller and leaves kdir at 0, so theta
        ' becomes 0. Example for kind 1: dx > 0 with dy ≥ 0 gives −1, and dx ≤ 0 with dy < 0 gives
        ' +1.
        Select Case kind
            Case 1
                'X rotate
                'lftbtn:   Rotation of dx
                'rigbtn:   Rotation of dy
                '----------------------------------------------
                If dx > 0 Then
                    If dy >= 0 Then
                        kdir = -1
                    Else
                        kind = 0                  ' ERROR
                    End If
                Else
                    If dy >= 0 Then
                        kind = 0
                    Else
                        kdir = 1
                    End If
                End If
            Case 2
                'Y rotate
                'lftbtn:  Rotation of -dx
                'rigbtn:   Rotation of dy

                If dx > 0 Then
                    If dy >= 0 Then
                        kind = 0
                    Else
                        kdir = -1
                    End If
                Else
                    If dy >= 0 Then
                        kdir = 1
                    Else
                        kind = 0                  'ERROR
                    End If
                End If
            Case 3  'Z rotate lftbtn:  Rotation of dx  rigbtn: Rotation of dy
                '----------------------------------------------
                If dx > 0 Then
                    If dy >= 0 Then
                        kdir = 1
                    Else
                        kind = 0                 'ERROR
                    End If
                Else
                    If dy >= 0 Then
                        kind = 0
                    Else
                        kdir = -1
                    End If
                End If
            Case 4   'Z rotate lftbtn:  Rotation of -dx 
                'rigbtn:   Rotation of -dy
                '----------------------------------------------
                If dx > 0 Then
                    If dy >= 0 Then
                        kind = 0
                    Else
                        kdir = 1
                    End If
                Else
                    If dy >= 0 Then
                        kdir = -1
                    Else
                        kind = 0                   'ERROR
                    End If
                End If
        End Select
        ' The angle grows with drag length at 3 per 50 units: a drag of (30, 40) gives dr = 50 and
        ' theta = ±3.
        dr = Math.Sqrt(dx * dx + dy * dy)                ' 移動距離 dr
        theta = kdir * 3.0# * dr / 50                    '回転角度 theta
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub RoundPrep(ByRef kind As Integer, ByRef nb As Integer, ByVal zb As Single)
        Dim b As Single
        Dim kx, j, n As Integer
        ' Finds the power-of-ten pair that RoundTreat takes. Values of 1 or more give kind 0, with
        ' nb divisions by 10 until CInt is below 10; smaller values give kind 1, with nb
        ' multiplications until CInt is positive. Example: 3456 gives kind 0, nb 3, and 0.0042
        ' gives kind 1, nb 3. CInt rounds halves to even, so 0.5 counts as 0 and takes another
        ' step.
        b = zb
        n = 0
        j = CInt(Int(b))
        If j > 0 Then
            kind = 0
            Do
                j = CInt(b)
                If j < 10 Then Exit Do
                n = n + 1
                b = 0.1 * b
            Loop
        Else
            kind = 1
            Do
                j = CInt(b)
                If j > 0 Then Exit Do
                n = n + 1
                b = 10 * b
            Loop
        End If
        nb = n
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub RoundTreat(ByVal kind As Integer, ByVal nb As Integer, ByRef zb As Single)
        Dim n As Integer
        Dim b As Single
        ' Rounds zb to a multiple of 10^nb (kind 0) or 10^−nb (kind 1). Example: kind 0, nb 3
        ' turns 3456 into 3000, and kind 1, nb 2 turns 1.234 into 1.23. CInt rounds halves to
        ' even, so kind 1 with nb 0 turns 2.5 into 2.
        If kind = 0 Then
            n = CInt(CSng(zb * 10.0# ^ (-nb)))
            zb = n * (10.0# ^ nb)
        Else
            n = CInt(CSng(zb * 10.0# ^ nb))
            zb = n * (10.0# ^ (-nb))
        End If
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub TimCal(ByVal ktim As Integer, ByRef timn As String)
        Dim tb, ty, tz As Single
        Dim tx As Date
        ' ktim ≤ 0 records the current time as the start. ktim > 0 formats the seconds since then
        ' as hours, minutes and seconds. Example: 3725 s gives 1, 2 and 5, written with the
        ' leading spaces Str adds, as " 1h 2min 5s".
        tx = Now
        If ktim > 0 Then
            tb = CSng(DateDiff(DateInterval.Second, Timst, tx))
            ty = Int(tb / 3600)
            tb = tb - ty * 3600
            tz = Int(tb / 60)
            tb = Int(tb - tz * 60)
            timn = Str(ty) + "h" + Str(tz) + "min" + Str(tb) + "s"
        Else
            Timst = tx
        End If
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub TmatMulti(ByRef tr1buf(,) As Single, ByRef tr2buf(,) As Single)
        Dim i, j, k As Integer
        Dim st As Single
        ' Replaces tr2buf with tr2buf × tr1buf, tr2buf on the left. The copy into trb is needed
        ' because tr2buf is both an input and the output. Both matrices are 4×4, used from index
        ' 1.
        Dim trb(4, 4) As Single
        For i = 1 To 4
            For j = 1 To 4
                trb(i, j) = tr2buf(i, j)
            Next
        Next
        For i = 1 To 4
            For j = 1 To 4
                st = 0.0#
                For k = 1 To 4
                    st += trb(i, k) * tr1buf(k, j)
                Next
                tr2buf(i, j) = st
            Next
        Next
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub TmatrixCalD(ByVal xr As Single, ByVal yr As Single, ByVal zr As Single, ByRef trbuf(,) As Single)
        '						全体座標軸とスクリーン座標軸の一致	      I
        Dim i, j, k As Integer
        Dim st, ctx, cty, ctz, thx, thy, thz As Single
        Dim tr1(4, 4), tr2(4, 4), tr3(4, 4), tr4(4, 4) As Single
        '全体座標軸とスクリーン座標軸の一致
        st = Pai / 180
        ' Builds trbuf = Rx(xr) · Ry(yr) · Rz(zr) from angles in degrees, each factor a
        ' right-handed rotation in homogeneous form. tr1 starts as the identity and is then reused
        ' for the middle product. Example: xr = 90 with yr = zr = 0 maps (0, 1, 0) to about (0, 0,
        ' 1).
        thx = xr * st
        thy = yr * st
        thz = zr * st
        'Tトランスマトリックスの単位行列化
        For i = 1 To 4
            tr1(i, i) = 1.0#
        Next i
        st = Math.Cos(thx)
        ctz = Math.Sin(thx)
        tr2(1, 1) = 1.0#
        tr2(2, 2) = st
        tr2(2, 3) = -ctz
        tr2(3, 2) = ctz
        tr2(3, 3) = st
        tr2(4, 4) = 1.0#
        st = Math.Cos(thy)
        cty = Math.Sin(thy)
        tr3(1, 1) = st
        tr3(1, 3) = cty
        tr3(2, 2) = 1.0#
        tr3(3, 1) = -cty
        tr3(3, 3) = st
        tr3(4, 4) = 1.0#
        st = Math.Cos(thz)
        ctz = Math.Sin(thz)
        tr4(1, 1) = st
        tr4(1, 2) = -ctz
        tr4(2, 1) = ctz
        tr4(2, 2) = st
        tr4(3, 3) = 1.0#
        tr4(4, 4) = 1.0#

        For i = 1 To 4
            For j = 1 To 4
                st = 0.0#
                For k = 1 To 4
                    st += tr1(i, k) * tr2(k, j)
                Next
                trbuf(i, j) = st
            Next
        Next
        For i = 1 To 4
            For j = 1 To 4
                st = 0.0#
                For k = 1 To 4
                    st += trbuf(i, k) * tr3(k, j)
                Next
                tr1(i, j) = st
            Next
        Next
        For i = 1 To 4
            For j = 1 To 4
                st = 0.0#
                For k = 1 To 4
                    st += tr1(i, k) * tr4(k, j)
                Next
                trbuf(i, j) = st
            Next
        Next
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub TmatrixCalE(ByVal xr As Single, ByVal yr As Single, ByVal zr As Single, ByRef trbuf(,) As Single)
        '	全体座標軸とスクリー－ン座標軸の一致
        Dim i, j, k As Integer
        Dim st, ctx, cty, ctz, thx, thy, thz As Single
        Dim tr1(4, 4), tr2(4, 4), tr3(4, 4), tr4(4, 4) As Single
        '全体座標軸とスクリーン座標軸の一致
        st = Pai / 180
        ' Same structure as TmatrixCalD with every sine negated, so each factor is the inverse of
        ' its counterpart there. Since they are multiplied in the same x, y, z order, the product
        ' is the inverse of Rz · Ry · Rx, not of TmatrixCalD's result.
        thx = xr * st
        thy = yr * st
        thz = zr * st
        'Tトランスマトリックスの単位行列化
        For i = 1 To 4
            tr1(i, i) = 1.0#
        Next i
        st = Math.Cos(thx)
        ctz = Math.Sin(thx)
        tr2(1, 1) = 1.0#
        tr2(2, 2) = st
        tr2(2, 3) = ctz
        tr2(3, 2) = -ctz
        tr2(3, 3) = st
        tr2(4, 4) = 1.0#
        st = Math.Cos(thy)
        cty = Math.Sin(thy)
        tr3(1, 1) = st
        tr3(1, 3) = -cty
        tr3(2, 2) = 1.0#
        tr3(3, 1) = cty
        tr3(3, 3) = st
        tr3(4, 4) = 1.0#
        st = Math.Cos(thz)
        ctz = Math.Sin(thz)
        tr4(1, 1) = st
        tr4(1, 2) = ctz
        tr4(2, 1) = -ctz
        tr4(2, 2) = st
        tr4(3, 3) = 1.0#
        tr4(4, 4) = 1.0#

        For i = 1 To 4
            For j = 1 To 4
                st = 0.0#
                For k = 1 To 4
                    st += tr1(i, k) * tr2(k, j)
                Next
                trbuf(i, j) = st
            Next
        Next
        For i = 1 To 4
            For j = 1 To 4
                st = 0.0#
                For k = 1 To 4
                    st += trbuf(i, k) * tr3(k, j)
                Next
                tr1(i, j) = st
            Next
        Next
        For i = 1 To 4
            For j = 1 To 4
                st = 0.0#
                For k = 1 To 4
                    st += tr1(i, k) * tr4(k, j)
                Next
                trbuf(i, j) = st
            Next
        Next
    End Sub
    '--------------------------------------------------------------------------------

    Private Sub TMatrixCos(ByVal thetax As Single, ByVal thetay As Single, ByVal thetaz As Single)
        '座標変換用の行列を作成する：余弦を用いる
        '  thetax: x軸回りの回転角
        'thetay, thetaz, TransMat(,)
        '     I　　　 　　　　　　　　　　O
        Dim i, j, k As Integer
        Dim ax, ay, az As Single
        Dim transmat1(,) As Single
        Dim transmat2(,) As Single
        Dim transmat3(,) As Single
        Dim trb(,) As Single
        ReDim transmat1(4, 4)
        ReDim transmat2(4, 4)
        ReDim transmat3(4, 4)
        ReDim trb(4, 4)
        ReDim TransMat(4, 4)
        ' Sets the shared TransMat to Rz(thetaz) · Ry(thetay) · Rx(thetax), with angles in
        ' radians, so a point is turned about x first, then y, then z. The ReDim clears TransMat,
        ' so column 4 holds no translation and only the corner (4,4) is 1.
        ax = Math.Cos(thetax)
        ay = Math.Sin(thetax)
        transmat3(1, 1) = 1.0#
        transmat3(2, 2) = ax
        transmat3(2, 3) = -ay
        transmat3(3, 2) = ay
        transmat3(3, 3) = ax
        transmat3(4, 4) = 1.0#
        ax = Math.Cos(thetay)
        ay = Math.Sin(thetay)
        transmat2(1, 1) = ax
        transmat2(1, 3) = ay
        transmat2(2, 2) = 1.0#
        transmat2(3, 1) = -ay
        transmat2(3, 3) = ax
        transmat2(4, 4) = 1.0#
        For i = 1 To 4
            For j = 1 To 4
                ax = 0.0#
                For k = 1 To 4
                    ax = ax + transmat2(i, k) * transmat3(k, j)
                Next k
                transmat1(i, j) = ax
            Next j
        Next i
        ax = Math.Cos(thetaz)
        ay = Math.Sin(thetaz)
        trb(1, 1) = ax
        trb(1, 2) = -ay
        trb(2, 1) = ay
        trb(2, 2) = ax
        trb(3, 3) = 1.0#
        trb(4, 4) = 1.0#
        For i = 1 To 4
            For j = 1 To 4
                ax = 0.0#
                For k = 1 To 4
                    ax = ax + trb(i, k) * transmat1(k, j)
                Next k
                TransMat(i, j) = ax
            Next j
        Next i
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub TmpFileIn()
        'メニュー情報をメニューファイルから取り込む
        Dim fromFile As IO.StreamReader
        Dim Fxx As String = DirOpen + "\Bars3VibRes.tmp"
        Try
            ' Restores the three remembered file names from the tmp file in DirOpen, one per line.
            ' If the file cannot be opened or read, the names keep their current values.
            fromFile = New IO.StreamReader(Fxx)
            Fstruct = fromFile.ReadLine
            Fm = fromFile.ReadLine
            Fy = fromFile.ReadLine
            fromFile.Close()
        Catch
        End Try
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub TmpFileOut()
        'メニュー情報をメニューファイルへ書き込む
        Dim toFile As IO.StreamWriter
        Dim Fxx As String = DirOpen + "\Bars3VibRes.tmp"
        ' Writes the three names in the order TmpFileIn reads them back.
        toFile = New IO.StreamWriter(Fxx)
        toFile.WriteLine(Fstruct)
        toFile.WriteLine(Fm)
        toFile.WriteLine(Fy)
        toFile.Close()
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub UFileAddA()
        Dim i, j As Integer
        j = 0
        For i = 1 To 6
            ' A name found in slots 1–6 moves to slot 1: slots 0…i-1 shift down one, and slot i is
            ' overwritten. Example: [A,B,C] with B in slot 0 gives [B,A,C].
            If UFileA(i) = UFileA(0) Then
                Dim k As Integer
                For k = i - 1 To 0 Step -1
                    UFileA(k + 1) = UFileA(k)
                Next
                j = 1
                Exit For
            End If
        Next
        ' When the name is not found, every slot moves down one, the old slot 6 drops off and the
        ' new name lands in slot 1. Either way the list is saved at once.
        If j = 0 Then
            For i = 5 To 0 Step -1
                UFileA(i + 1) = UFileA(i)
            Next
        End If
        UseFileAOut()
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub UFileAddB()
        Dim i, j As Integer
        j = 0
        ' Same move-to-front update as UFileAddA, applied to the second list and saved through
        ' UseFileBOut.
        For i = 1 To 6
            If UFileB(i) = UFileB(0) Then
                Dim k As Integer
                For k = i - 1 To 0 Step -1
                    UFileB(k + 1) = UFileB(k)
                Next
                j = 1
                Exit For
            End If
        Next
        If j = 0 Then
            For i = 5 To 0 Step -1
                UFileB(i + 1) = UFileB(i)
            Next
        End If
        UseFileBOut()
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub UseFileAIn()
        'メニュー情報をメニューファイルから取り込む
        Dim fromFile As IO.StreamReader
        Dim Fxx As String = DirOpen + "\Bars3VRUFileA.tmp"
        Try
            fromFile = New IO.StreamReader(Fxx)
            Dim n As Integer = 0
            ' Fills slots from 1 upward, one name per line; slots past the last line read keep
            ' their values. A seventh line would index past slot 6, and the empty Catch absorbs
            ' that exception, so at most six names load.
            Do While (fromFile.Peek() <> -1)
                n += 1
                UFileA(n) = fromFile.ReadLine
            Loop
            fromFile.Close()
        Catch
        End Try
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub UseFileAOut()
        'メニュー情報をメニューファイルへ書き込む
        Dim toFile As IO.StreamWriter
        Dim Fxx As String = DirOpen + "\Bars3VRUFileA.tmp"
        toFile = New IO.StreamWriter(Fxx)
        ' Writes slots 1–6 in order and stops at the first empty one, so names after a gap are not
        ' written.
        For i As Integer = 1 To 6
            If UFileA(i) = "" Then Exit For
            toFile.WriteLine(UFileA(i))
        Next
        toFile.Close()
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub UseFileBIn()
        'メニュー情報をメニューファイルから取り込む
        Dim fromFile As IO.StreamReader
        Dim Fxx As String = DirOpen + "\Bars3VRUFileB.tmp"
        Try
            fromFile = New IO.StreamReader(Fxx)
            Dim n As Integer = 0
            ' Same loading as UseFileAIn, for the second list.
            Do While (fromFile.Peek() <> -1)
                n += 1
                UFileB(n) = fromFile.ReadLine
            Loop
            fromFile.Close()
        Catch
        End Try
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub UseFileBOut()
        'メニュー情報をメニューファイルへ書き込む
        Dim toFile As IO.StreamWriter
        Dim Fxx As String = DirOpen + "\Bars3VRUFileB.tmp"
        toFile = New IO.StreamWriter(Fxx)
        ' Same saving as UseFileAOut, for the second list.
        For i As Integer = 1 To 6
            If UFileB(i) = "" Then Exit For
            toFile.WriteLine(UFileB(i))
        Next
        toFile.Close()
    End Sub
    '--------------------------------------------------------------------------------

    Public Sub VCosCalc(ByRef kh As Integer)
        '要素ごとの局所座標系の余弦をもとめる
        'Xdata(),Ydata(),Zdata(),Npoint, NNelem(,), Nelem
        '   I       I       I                 I     I
        Dim kx, i, j, k, ia, ib As Integer
        Dim hx, cosa, sina, pai2, ang99, dcx, dcz, dc, smx, dc0, dc1, dc2, dc3, dc4, dc5 As Single
        Dim vbar(3) As Single
        Dim vb(4) As Single
        ' For each element, builds its axes from the vector between its end nodes and its
        ' AngleYBar, then stores in CosYBar the image of the z unit vector under that rotation.
        ' Stops with kh = 1 and a message at the first element whose ends coincide; earlier
        ' elements keep their new values. pai2 is pi/2, and ang99 converts degrees to radians.
        pai2 = 1.570796
        ang99 = Pai / 180
        kh = 0
        For k = 1 To Nelem
            ia = NNelem(k, 1)                            '始点節点番号
            ib = NNelem(k, 2)                            '終点節点番号
            '要素の節点位置ベクトル vbar(i)の余弦
            vbar(1) = Xdata(ib) - Xdata(ia)
            vbar(2) = Ydata(ib) - Ydata(ia)
            vbar(3) = Zdata(ib) - Zdata(ia)
            If vbar(1) = 0.0# And vbar(2) = 0.0# And vbar(3) = 0.0# Then  '要素組節点重なり
                kh = 1
                MsgBox("要素" + Str(k) + "の両端節点が重なっています！", MsgBoxStyle.OkOnly, "データエラー")
                Exit Sub
            End If
            ' The angle is negated here, and negated again if the vector is flipped.
            smx = -AngleYBar(k) * ang99
            '・Z軸が正の区間(Y軸が負の領域)にある場合、ベクトルを反転&Y軸角度を反転
            If vbar(3) < 0.0# Then
                ' Flipping makes the z component non-negative, so the elevation term −atan(z /
                ' horizontal length) below lies between −pi/2 and 0.
                smx = -smx
                For i = 1 To 3
                    vbar(i) = -vbar(i)
                Next
            End If
            ' cosa and sina hold angles, not a cosine and sine. cosa is the turn about y: 0 for a
            ' horizontal element, pi/2 for a vertical one, otherwise minus the elevation. sina is
            ' the turn about z: the azimuth of the horizontal part.
            kx = 0
            If vbar(3) = 0.0# Then
                cosa = 0.0#
            ElseIf vbar(1) = 0.0# And vbar(2) = 0.0# Then
                cosa = pai2
                kx = 1
                sina = 0.0#
            Else
                '単純なx-y軸の回転の類型
                '余角γをもとめる
                hx = 0.0#
                For i = 1 To 3
                    hx = hx + vbar(i) * vbar(i)
                Next i
                dc = Math.Sqrt(hx)
                hx = 0.0#
                For i = 1 To 2
                    hx = hx + vbar(i) * vbar(i)
                Next i
                hx = Math.Sqrt(hx)
                cosa = -Math.Atan(vbar(3) / hx)
            End If
            'Z軸回りの回転角度βをもとめる
            If kx = 0 Then
                ' Azimuth by case: ±pi/2 on the y axis, 0 or pi on the x axis, otherwise atan(y/x)
                ' shifted by pi when x is negative, giving a range from −pi/2 to 3pi/2.
                If vbar(1) = 0.0# Then
                    If vbar(2) > 0.0# Then
                        sina = pai2
                    Else
                        sina = -pai2
                    End If
                ElseIf vbar(2) = 0.0# Then
                    If vbar(1) > 0.0# Then
                        sina = 0.0#
                    Else
                        sina = Pai
                    End If
                Else
                    sina = Math.Atan(vbar(2) / vbar(1))
                    If vbar(1) < 0.0# Then
                        sina = sina + Pai
                    End If
                End If
            End If
            '座標変換マトリックスの作成
            '　余弦を使用 --- 要素軸回りのねじりoffset補正を行わない
            TMatrixCos(smx, cosa, sina)
            'Vbar(j,i)は材軸方向を、Cbar(i,j)	は材軸に垂直な線を現す
            vb(1) = 0.0#
            vb(2) = 0.0#
            vb(3) = 1.0#
            vb(4) = 1.0#
            ' Applying TransMat to (0, 0, 1, 1) picks out its third column plus the translation
            ' column, which TMatrixCos leaves at zero. Example: an element along +x with angle 0
            ' gives the identity matrix and CosYBar (0, 0, 1). A vertical element gives about (1,
            ' 0, 0).
            For i = 1 To 3
                hx = 0.0#
                For j = 1 To 4
                    hx = hx + TransMat(i, j) * vb(j)
                Next j
                CosYBar(k, i) = hx
            Next i
        Next k
    End Sub
    '----------------------------------------------
    '--------------------------------------------------------------------------------

    Public Sub XYCalc(ByRef xb As Single, ByRef yb As Single)
        'Cfix				アスペクト比
        'XYscale						スケール設定時の長さ
        Dim dx, dy As Single
        ' Converts a plot coordinate to pixels in place: x = (x − XaxisMin)·XYscale + Xlower and y
        ' = Yupper − (y − YaxisMin)·XYscale, with Cfix dividing x or multiplying y as DrawScale
        ' chose. Example: Cfix 1, XaxisMin 0, XYscale 50 and Xlower 20 map x = 2 to 120.
        dx = xb - XaxisMin
        dy = yb - YaxisMin
        If Cfix < 1.0# Then
            xb = dx * XYscale + Xlower
            yb = Yupper - dy * XYscale * Cfix
        Else
            xb = dx * XYscale / Cfix + Xlower
            yb = Yupper - dy * XYscale
        End If
    End Sub
    '--------------------------------------------------------------------------------
End Module
