' Animates the displaced shape of a three-dimensional model of two-node line elements, read frame
' by frame from the result file Fy, and can save each frame as a numbered JPEG. Each element is
' drawn as one line between its end nodes after the model is centred, rotated and projected. Load
' reads every selected frame once through CfileInput2U to get the displacement scale, then draws
' the base view through InitDrawExe and DrawExecute. DrawExecute fits the plot scale to both the
' base shape and every displaced frame, which CfileCheckU re-reads. Button1 and Button7 read
' frames in order from one open reader through CfileInput1U and draw each with DrawExecute2, which
' applies the accumulated rotation TransMatA. InitFlag, KparamChange and KmouseDrag tell
' DrawExecute which setup steps to redo; with KAnal=0 only every Nstep-th time step and the last
' are used, otherwise every step from 0 to NdivCyc.
Imports System.IO
Imports System.Math

Public Class Bars3VRPos9
    ''' <summary>
    ''' Bitmap behind PictureBox1.Image. InitDrawExe draws into it and ReDrawExe copies it onto the
    ''' control. Callers that resize the picture box replace it with a bitmap of the new size before
    ''' drawing.
    ''' </summary>
    Dim PicImage As Bitmap
    ''' <summary>
    ''' Path of the image file to save. Button6 sets it, and Button7 refuses to run while it is
    ''' empty. Button7 overwrites it with each numbered frame name, then sets it back to the base
    ''' name plus ".jpg".
    ''' </summary>
    Dim Fx As String
    ''' <summary>
    ''' 0 makes DrawExecute run its first-draw setup again; InitDrawExe sets it to 2 after drawing.
    ''' TextInputAll compares old and new factors only while it is above 0, and ResizeEnd redraws
    ''' only while it is above 0.
    ''' </summary>
    Dim InitFlag As Integer
    ''' <summary>
    ''' 1 while Shift is held; KeyDown sets it and any KeyUp clears it. While set, the mouse
    ''' handlers rotate the view instead of dragging a zoom frame.
    ''' </summary>
    Dim KeyShift As Integer
    Dim KindRot As Integer
    ''' <summary>
    ''' Last time-step index, TimeMax/DTime rounded down after adding 0.001, so a quotient such as
    ''' 9.9999 from float error still gives 10. It is recomputed before each pass over the file when
    ''' KAnal=0.
    ''' </summary>
    Dim Kmax As Integer
    ''' <summary>
    ''' 0 when idle. 1 after a left press outside Shift mode, and also after a confirmed zoom. 2
    ''' once a dashed frame is on screen and must be erased by drawing it again. While it is
    ''' nonzero, DrawExecute skips recentring, so a zoomed view keeps its model.
    ''' </summary>
    Dim KmouseDrag As Integer
    ''' <summary>
    ''' 1 means the factors changed, and DrawExecute then recomputes eye height, projection, scale
    ''' and element order. 2, set after a rotation, does the same but keeps Eyeh. DrawExecute resets
    ''' it to 0 when it finishes.
    ''' </summary>
    Dim KparamChange As Integer
    ''' <summary>
    ''' Pen width in pixels; TextInputAll keeps it between 1 and 3.
    ''' </summary>
    Dim LineWidth As Integer
    ''' <summary>
    ''' Set to 0.8*Rlenmax by DrawExecute. CfileCheckU and DrawExecute2 pass the same value to
    ''' PerspecCalc, so their frames match the base view's projection.
    ''' </summary>
    Dim RlenScreen As Single
    ''' <summary>
    ''' Seconds Button1 waits between frames, read from TextBox7; 0 or less means no wait.
    ''' </summary>
    Dim TimeWait As Single
    ''' <summary>
    ''' Last mouse position accepted inside the picture box. Move events at this same position are
    ''' ignored.
    ''' </summary>
    Dim Xmb As Single
    Dim Ymb As Single
    ' The press point of a zoom drag, the fixed corner of its frame.
    Dim Xms As Single
    Dim Yms As Single
    Dim XYfocus As Rectangle
    ''' <summary>
    ''' Accumulated 4x4 transform with 1-based indexes. TmatAcalc(0) resets it to TransMat and
    ''' TmatAcalc(1) folds in each rotation step. Animation frames are rebuilt from raw data every
    ''' time, so DrawExecute2 applies this whole product to them.
    ''' </summary>
    Dim TransMatA(4, 4) As Single

    ''' <summary>
    ''' Returns the screen-space bounds that enclose every selected frame, so DrawExecute can pick a
    ''' scale at which no frame leaves the plot. Each frame's nodes are displaced, rotated by
    ''' TransMatA, converted to the second set of view arrays, projected, and bounded. The result is
    ''' the union of the bounds over all frames. The file is opened afresh, so each call starts at
    ''' the first frame.
    ''' </summary>
    Private Sub CfileCheckU(ByVal fxx As String, ByRef xamin As Single, _
                ByRef xamax As Single, ByRef yamin As Single, ByRef yamax As Single)
        'データ読み込み・最大値確認　（ユーザー座標系）
        '  z軸方向が上向き指定
        Dim sr As New System.IO.StreamReader(fxx)
        'StreamReader の新しいインスタンスを生成する
        Dim str As String
        Dim cone() As String  'カンマで区切った結果を受け取る配列
        Dim i, kc, ks, icyc, n, m As Integer
        Dim xmin2, xmax2, ymin2, ymax2 As Single

        ' Frame selection matches Button1, Button7 and CfileInput2U, so the bounds cover exactly
        ' the frames that are drawn.
        If (KAnal = 0) Then
            kc = Kmax
        Else
            kc = NdivCyc
        End If
        n = 0
        ks = 0
        For icyc = 0 To kc
            If (KAnal = 0) Then
                ks = icyc Mod Nstep
            End If
            ' ks stays 0 when KAnal is not 0, so every cycle step is read. With KAnal=0, Kmax=10
            ' and Nstep=3, the frames read are 0, 3, 6, 9 and 10.
            If (ks = 0 Or icyc = kc) Then
                If (KAnal = 0) Then
                    ' Skips to the next frame header, which carries the step number and time, and
                    ' in the cyclic case also an angle. The time and angle are left in the shared
                    ' TimeNew and AngleN.
                    Do
                        str = sr.ReadLine 'ファイルを一行ずつ読み込む
                        cone = str.Split(","c)
                    Loop While cone(0) <> "＜時間メッシュ番号、時間＞"
                    i = CInt(cone(1))
                    TimeNew = CSng(cone(2))
                Else
                    Do
                        str = sr.ReadLine
                        cone = str.Split(","c)
                    Loop While cone(0) <> "＜周期内メッシュ番号、角度、周期内時間＞"
                    i = CInt(cone(1))
                    AngleN = CSng(cone(2))
                    TimeNew = CSng(cone(3))
                End If
                ' The line right after the displacement marker is discarded before the Npoint node
                ' rows are read.
                Do
                Loop While sr.ReadLine <> "＜変位データ＞"
                str = sr.ReadLine
                ' Row i is stored as node i. Columns 2 to 4 of each row are its x, y and z
                ' displacements.
                For i = 1 To Npoint
                    str = sr.ReadLine
                    cone = str.Split(","c)
                    For m = 1 To 3
                        Tdisp(i, m) = CSng(cone(m + 1))
                    Next m
                Next i
                ' Displaced position = raw coordinate - centre + DispRatio * displacement. For
                ' example, x=10, centre 4, displacement 20 and ratio 0.05 give 10-4+1 = 7.
                For i = 1 To Npoint
                    Xmodel2(i) = Xdata(i) - CenterPos(1) + DispRatio * Tdisp(i, 1)
                    Ymodel2(i) = Ydata(i) - CenterPos(2) + DispRatio * Tdisp(i, 2)
                    Zmodel2(i) = Zdata(i) - CenterPos(3) + DispRatio * Tdisp(i, 3)
                Next i
                ' The frames are turned by the accumulated rotation TransMatA, as DrawExecute2 turns
                ' them; TransMat holds only the last rotation step.
                Dim tm(,) As Single = TransMat
                TransMat = TransMatA
                ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
                TransMat = tm
                ' Rlenmodel and RlenScreen are the values the last DrawExecute set, so these
                ' bounds use the same viewing distance as the drawn shape.
                CoordiChange2(Rlenmodel)
                Call PerspecCalc(KE1, KE2, RlenScreen, _
                                       Xview2, Yview2, Zview2, Xscreen2, Yscreen2)
                Call AxisCheckS(KE1, KE2, xmin2, xmax2, ymin2, ymax2, _
                    Xscreen2, Yscreen2)
                ' The first frame seeds the four bounds and later frames only widen them; n
                ' records that seeding has been done.
                If (n = 0) Then
                    xamin = xmin2
                    xamax = xmax2
                    yamin = ymin2
                    yamax = ymax2
                    n = 1
                Else
                    If (xamin > xmin2) Then
                        xamin = xmin2
                    End If
                    If (xamax < xmax2) Then
                        xamax = xmax2
                    End If
                    If (yamin > ymin2) Then
                        yamin = ymin2
                    End If
                    If (yamax < ymax2) Then
                        yamax = ymax2
                    End If
                End If
            End If
        Next icyc
        sr.Close()
    End Sub
    ''' <summary>
    ''' Reads the frame whose step number equals Kstep from the already open reader sr. It leaves
    ''' the reader just after that frame's rows, so callers must request steps in increasing order
    ''' from one reader. delta returns the largest displacement length among the end nodes of
    ''' elements whose KdrawElem is above 0.
    ''' </summary>
    Private Sub CfileInput1U(ByVal fxx As String, ByVal sr As StreamReader, ByRef delta As Single)
        '変位データの入力　　（ユーザー座標系）
        '  z軸方向が上向き指定
        Dim str As String
        Dim cone() As String  'カンマで区切った結果を受け取る配列
        Dim j, ke, i, m, k As Integer
        Dim rc As Single
        If (KAnal = 0) Then
            Do
                str = sr.ReadLine 'ファイルを一行ずつ読み込む
                cone = str.Split(","c)
                ' Headers with other step numbers are passed over. If no header has Kstep, the
                ' reads run past the end of the file, and splitting the Nothing that ReadLine then
                ' returns throws.
                If (cone(0) = "＜時間メッシュ番号、時間＞") Then
                    k = CInt(cone(1))
                    TimeNew = CSng(cone(2))
                    If (k = Kstep) Then Exit Do
                End If
            Loop While True
        Else
            Do
                str = sr.ReadLine
                cone = str.Split(","c)
                If (cone(0) = "＜周期内メッシュ番号、角度、周期内時間＞") Then
                    k = CInt(cone(1))
                    AngleN = CSng(cone(2))
                    TimeNew = CSng(cone(3))
                    If (k = Kstep) Then Exit Do
                End If
            Loop While True
        End If
        ' As in CfileCheckU, the line after the marker is discarded and the next Npoint rows are
        ' nodes 1 to Npoint.
        Do
        Loop While sr.ReadLine <> "＜変位データ＞"
        str = sr.ReadLine
        For i = 1 To Npoint
            str = sr.ReadLine
            cone = str.Split(","c)
            For m = 1 To 3
                Tdisp(i, m) = CSng(cone(m + 1))
            Next m
        Next i

        ' Squared lengths are compared and the square root is taken once at the end. A
        ' displacement of (3,4,0) gives rc=25 and delta=5. Only drawn elements count, so after a
        ' zoom the caption reflects the visible part.
        delta = 0.0#
        For ke = KE1 To KE2
            If (KdrawElem(ke) > 0) Then
                For j = 1 To 2
                    k = NNelem(ke, j)
                    rc = 0.0#
                    For m = 1 To 3
                        rc = rc + Tdisp(k, m) ^ 2
                    Next m
                    If (rc > delta) Then
                        delta = rc
                    End If
                Next j
            End If
        Next ke
        delta = CSng(Sqrt(delta))
    End Sub
    ''' <summary>
    ''' Scans every selected frame and returns the largest absolute displacement component, not the
    ''' vector length, over the end nodes of drawn elements. A displacement of (3,-4,0) gives 4 here
    ''' but 5 in CfileInput1U. Load relies on any read failure raising an exception, which it treats
    ''' as an unreadable file.
    ''' </summary>
    Private Sub CfileInput2U(ByVal fxx As String, ByRef delta As Single)
        '　　　　　　　　　　　　　　　　　（ユーザー座標系）
        '  z軸方向が上向き指定
        Dim str As String
        Dim cone() As String  'カンマで区切った結果を受け取る配列
        Dim i, ke, icyc, n, j, k, m, kc As Integer
        Dim rc As Single

        ' The reader is closed on every exit, also when a short or malformed file makes a read fail.
        Using sr As New System.IO.StreamReader(fxx)
            'StreamReader の新しいインスタンスを生成する
            delta = 0.0#
            If (KAnal = 0) Then
                kc = Kmax
            Else
                kc = NdivCyc
            End If
            n = 0
            ' n stays 0 when KAnal is not 0, so every cycle step from 0 to NdivCyc is scanned.
            For icyc = 0 To kc
                If (KAnal = 0) Then
                    n = icyc Mod Nstep
                End If
                If (n = 0 Or icyc = kc) Then
                    If (KAnal = 0) Then
                        Do
                            str = sr.ReadLine 'ファイルを一行ずつ読み込む
                            cone = str.Split(","c)
                        Loop While cone(0) <> "＜時間メッシュ番号、時間＞"
                        i = CInt(cone(1))
                        TimeNew = CSng(cone(2))
                    Else
                        Do
                            str = sr.ReadLine
                            cone = str.Split(","c)
                        Loop While cone(0) <> "＜周期内メッシュ番号、角度、周期内時間＞"
                        i = CInt(cone(1))
                        AngleN = CSng(cone(2))
                        TimeNew = CSng(cone(3))
                    End If
                    ' A file that ends before the marker stops here, and the next read fails.
                    Do
                        str = sr.ReadLine
                    Loop Until str = "＜変位データ＞" Or str Is Nothing
                    str = sr.ReadLine
                    For i = 1 To Npoint
                        str = sr.ReadLine
                        cone = str.Split(","c)
                        For m = 1 To 3
                            Tdisp(i, m) = CSng(cone(m + 1))
                        Next m
                    Next i
                    ' delta is reset only once before the frame loop, so the maximum runs across
                    ' all frames and not per frame.
                    For ke = KE1 To KE2
                        If (KdrawElem(ke) > 0) Then
                            For j = 1 To 2
                                k = NNelem(ke, j)
                                For m = 1 To 3
                                    rc = Abs(Tdisp(k, m))
                                    If (rc > delta) Then
                                        delta = rc
                                    End If
                                Next m
                            Next j
                        End If
                    Next ke
                End If
            Next icyc
        End Using
    End Sub
    ''' <summary>
    ''' Fills the second set of view arrays that CfileCheckU projects, so the bounds pass leaves
    ''' Xview, Yview and Zview of the drawn shape alone. Model z becomes view y, and model y shifted
    ''' by rlenb becomes view z. Model point (1,2,3) with rlenb=10 becomes view (1,3,12).
    ''' </summary>
    Private Sub CoordiChange2(ByVal rlenb As Single)
        '座標変換計算２　　（ユーザー座標系）
        '　　ユーザー座標系がスクリーン座標系と異なる場合
        '　　Y座標変位がスクリーン座標Z軸方向となる指定
        '＊QuickBASIC スクリーン座標系に合わせてY軸反転（上向き）
        Dim i As Integer
        For i = 1 To Npoint
            Xview2(i) = Xmodel2(i)
            Yview2(i) = Zmodel2(i)
            Zview2(i) = Ymodel2(i) + rlenb
        Next i
    End Sub
    ''' <summary>
    ''' DrawExecute takes the plot width and height from these bounds. Button8 and ResizeEnd call
    ''' this again after resizing the picture box so the bounds follow the new size.
    ''' </summary>
    Private Sub DrawAreaSet()
        '描画領域設定
        Xlower = 40
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40
    End Sub
    ''' <summary>
    ''' Draws the current model into gr; the flag fields decide how much setup runs first. With
    ''' InitFlag=0 and no zoom, it recentres the raw model, resets the rotation to ZRotate and
    ''' applies it. With KparamChange set, it reprojects, widens the axis bounds to cover every
    ''' animation frame, sets the scale and re-sorts elements. It then draws the first NEdraw
    ''' elements in KEorder order and clears KparamChange and KindRot.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)
        '図形作成
        '  z軸方向が上向き指定
        Dim kd, ke, i, m, k As Integer
        Dim dxp, dyp As Single
        Dim xw, rw As Single
        Dim xa(2), ya(2) As Single
        Dim rd As Single
        Dim zz1 As Single

        '再描画用初期設定
        Dim pen1 As New Pen(Color.Black)
        'ペンオブジェクトの作成
        dxp = gr.DpiX
        rd = gr.DpiY
        xw = Xupper - Xlower
        rw = Yupper - Ylower

        Call TextInputAll()
        ' TextInputAll runs first, so a factor typed into a text box can set KparamChange before
        ' the check below.
        If (InitFlag = 0) Then
            Call AxisCheck(KE1, KE2, zz1, _
                   Xdata, Ydata, Zdata)
            ' Load sets Rlenmax to 0, so the first draw takes the size that AxisCheck returns and
            ' later draws keep it.
            If (Rlenmax = 0.0#) Then
                Rlenmax = zz1
            End If
            ' After a confirmed zoom KmouseDrag is 1, and this block is skipped so the transformed
            ' model chosen by the zoom is kept.
            If (KmouseDrag = 0) Then
                For k = 1 To 3
                    CenterPos(k) = 0.5 * (AxisMin(k) + AxisMax(k))
                Next k
                For i = 1 To Npoint
                    Xmodel(i) = Xdata(i) - CenterPos(1)
                    Ymodel(i) = Ydata(i) - CenterPos(2)
                    Zmodel(i) = Zdata(i) - CenterPos(3)
                Next i

                Eyeh = Rlenmax * HFactor
                ' TransMat is built from the angle ZRotate, which is 30 after Load, Button3 or
                ' Button9, and 0 from Button4 or Button8. TmatAcalc(0) then restarts the
                ' accumulated transform from this single step.
                Call TmatrixCalD(0.0#, 0.0#, ZRotate, TransMat)
                Call TmatAcalc(0)
                Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
            End If
        End If
        ' KparamChange=1 recomputes the eye height from HFactor. KparamChange=2, after a rotation,
        ' keeps the current Eyeh and redoes the rest.
        If (KparamChange >= 1) Then
            If (KparamChange = 1) Then
                Eyeh = Rlenmax * HFactor
            End If
            Rlenmodel = Rlenmax * DistFactor
            Call CoordiChange(Rlenmodel)
            ' With Rlenmax=50 this gives 40. The same value is used by every later projection
            ' until the next parameter change.
            RlenScreen = 0.8 * Rlenmax
            Call PerspecCalc(KE1, KE2, RlenScreen, Xview, Yview, _
                  Zview, Xscreen, Yscreen)
            Call AxisCheckS(KE1, KE2, _
                  XaxisMin, XaxisMax, YaxisMin, YaxisMax, Xscreen, Yscreen)
            ' CfileCheckU re-reads the whole result file, so every parameter change costs a full
            ' pass over it. Its bounds are merged here so DrawScale fits all frames.
            Call CfileCheckU(Fy, xa(1), xa(2), ya(1), ya(2))
            If (xa(1) < XaxisMin) Then
                XaxisMin = xa(1)
            End If
            If (xa(2) > XaxisMax) Then
                XaxisMax = xa(2)
            End If
            If (ya(1) < YaxisMin) Then
                YaxisMin = ya(1)
            End If
            If (ya(2) > YaxisMax) Then
                YaxisMax = ya(2)
            End If
            Call DrawScale(dxp, rd, xw, rw, XaxisMin, XaxisMax, _
                                 YaxisMin, YaxisMax)
            ' The drawing loop uses KEorder(1 to NEdraw). ElemSort runs only on a parameter
            ' change, so a plain redraw reuses the previous order.
            Call ElemSort(KE1, KE2)
        End If

        pen1.Width = LineWidth
        For m = 1 To NEdraw
            ke = KEorder(m)
            For k = 1 To 2
                kd = NNelem(ke, k)
                dxp = Xscreen(kd)
                dyp = Yscreen(kd)
                ' XYCalc receives the projected coordinates in dxp and dyp, and their values
                ' afterwards are used as the pixel end point.
                Call XYCalc(dxp, dyp)
                xa(k) = dxp
                ya(k) = dyp
            Next k
            gr.DrawLine(pen1, xa(1), ya(1), xa(2), ya(2))
        Next m
        ' With the flags cleared, a later redraw that changes nothing just repaints with the
        ' existing projection and scale.
        KparamChange = 0
        KindRot = 0
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Draws one animation frame into gr. Model coordinates are rebuilt from the raw data plus the
    ''' scaled displacements, turned by the whole accumulated TransMatA, and projected with the
    ''' current Rlenmodel and RlenScreen. The elements are drawn in blue in KEorder order, with a
    ''' caption showing deltamax and the step. No scale is computed here; the frames rely on the
    ''' scale from the last DrawExecute, which CfileCheckU made cover all frames.
    ''' </summary>
    Private Sub DrawExecute2(ByRef gr As Graphics, ByVal deltamax As Single)
        '図形作成2          (変位分表示機能追加）
        '　　マウス動作による図形拡大、パラメータ変更、回転による図形再作成
        Dim sb As String
        Dim ke, i, k, m, kd As Integer
        Dim xp, yp As Single
        Dim xa(2), ya(2) As Single
        ' Fontオブジェクトの作成
        Dim fnt As New Font("ＭＳ ゴシック", 9)
        ' Brushオブジェクトの作成
        Dim drb As Brush = New SolidBrush(Color.Black)
        ' Penオブジェクトの作成
        Dim pen1 As New Pen(Color.Blue)

        '再描画用初期設定
        TextInputAll()
        ' Rebuilding from Xdata on every frame keeps displacements from piling up. It also
        ' overwrites Xmodel, Ymodel and Zmodel, so after an animation they hold the last frame
        ' drawn.
        For i = 1 To Npoint
            Xmodel(i) = Xdata(i) - CenterPos(1) + DispRatio * Tdisp(i, 1)
            Ymodel(i) = Ydata(i) - CenterPos(2) + DispRatio * Tdisp(i, 2)
            Zmodel(i) = Zdata(i) - CenterPos(3) + DispRatio * Tdisp(i, 3)
        Next i
        ModelTransA(Npoint)
        Call CoordiChange(Rlenmodel)
        Call PerspecCalc(KE1, KE2, RlenScreen, Xview, Yview, _
                 Zview, Xscreen, Yscreen)

        pen1.Width = LineWidth
        For m = 1 To NEdraw
            ke = KEorder(m)
            For k = 1 To 2
                kd = NNelem(ke, k)
                xp = Xscreen(kd)
                yp = Yscreen(kd)
                Call XYCalc(xp, yp)
                xa(k) = xp
                ya(k) = yp
            Next k
            gr.DrawLine(pen1, xa(1), ya(1), xa(2), ya(2))
        Next m
        '変位の最大表示
        sb = "作画範囲の最大変位量＝" + Str(deltamax)
        ' The caption shows the step number with the time when KAnal=0, or with the angle
        ' otherwise. Str gives positive numbers a leading space.
        If (KAnal = 0) Then
            sb = sb + "   時間No." + Str(Kstep)
            sb = sb + "    時間" + Str(TimeNew)
        Else
            sb = sb + "   角度No." + Str(Kstep)
            sb = sb + "    角度" + Str(AngleN)
        End If
        gr.DrawString(sb, fnt, drb, 10, 10)
        fnt.Dispose()
        drb.Dispose()
        pen1.Dispose()
        System.Windows.Forms.Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Draws a dashed reversible frame around the zoom rectangle. Drawing the same rectangle a
    ''' second time restores the screen, which is how MouseMove erases the previous frame.
    ''' DrawReversibleFrame works in screen coordinates, so the corners are converted with
    ''' PointToScreen.
    ''' </summary>
    Private Sub DrawFocusRect2()
        '矩形の描画（スクリーン座標系）
        Dim r As Rectangle
        Dim p1, p2 As Point

        ' The smaller coordinate goes to p1 so that the width and height come out non-negative.
        If (Xmouse(1) <= Xmouse(2)) Then
            p1.X = CInt(Xmouse(1))
            p2.X = CInt(Xmouse(2))
        Else
            p1.X = CInt(Xmouse(2))
            p2.X = CInt(Xmouse(1))
        End If
        If (Ymouse(1) <= Ymouse(2)) Then
            p1.Y = CInt(Ymouse(1))
            p2.Y = CInt(Ymouse(2))
        Else
            p1.Y = CInt(Ymouse(2))
            p2.Y = CInt(Ymouse(1))
        End If
        p1 = PictureBox1.PointToScreen(p1)
        p2 = PictureBox1.PointToScreen(p2)

        r.X = p1.X
        r.Y = p1.Y

        r.Width = p2.X - p1.X
        r.Height = p2.Y - p1.Y

        System.Windows.Forms.ControlPaint.DrawReversibleFrame( _
            r, Color.DarkGray, FrameStyle.Dashed)
    End Sub

    ''' <summary>
    ''' Attaches PicImage to the picture box, clears it and runs DrawExecute on it. InitFlag=2
    ''' afterwards makes later draws skip the first-draw setup. The bitmap keeps its size, so
    ''' callers that resize the picture box create a new PicImage first.
    ''' </summary>
    Private Sub InitDrawExe()
        '初期図形描画
        PictureBox1.Image = PicImage
        Dim gr1 As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr1.Clear(Color.White)
        Call DrawExecute(gr1)
        InitFlag = 2
        gr1.Dispose()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Applies rows 1 to 3 of TransMatA to the first nb points of Xmodel, Ymodel and Zmodel in
    ''' place. Columns 1 to 3 are multiplied with the point, column 4 is added, and row 4 is not
    ''' used. With the identity in columns 1 to 3 and (1,2,3) in column 4, point (0,0,0) becomes
    ''' (1,2,3).
    ''' </summary>
    Private Sub ModelTransA(ByVal nb As Integer)
        'モデル座標系の移動            （開始座標位置を原点にするため）
        '　ＶＢ版での行列計算方式
        Dim an(3), sum As Single
        Dim i, m, j As Integer
        '
        For i = 1 To nb
            ' The point is copied into an before any output is written, so the new x does not feed
            ' into the y and z rows.
            an(1) = Xmodel(i)
            an(2) = Ymodel(i)
            an(3) = Zmodel(i)
            For j = 1 To 3
                sum = 0.0#
                For m = 1 To 3
                    sum = sum + TransMatA(j, m) * an(m)
                Next m
                sum = sum + TransMatA(j, 4)
                Select Case j
                    Case 1
                        Xmodel(i) = sum
                    Case 2
                        Ymodel(i) = sum
                    Case 3
                        Zmodel(i) = sum
                End Select
            Next j
        Next i
    End Sub
    ''' <summary>
    ''' Redraws into the bitmap, then paints the bitmap straight onto the control surface. This
    ''' covers any dashed frame still on screen, as after a cancelled zoom.
    ''' </summary>
    Private Sub ReDrawExe()
        Dim gr1 As Graphics = Graphics.FromImage(PictureBox1.Image)
        Dim gr As Graphics
        Dim ix, iy As Integer
        gr1.Clear(Color.White)
        Call DrawExecute(gr1)
        gr1.Dispose()

        gr = PictureBox1.CreateGraphics
        ix = PicImage.Width
        iy = PicImage.Height

        gr.Clear(Color.White)
        gr.DrawImage(PicImage, 0, 0, ix, iy)
        gr.Dispose()
        System.Windows.Forms.Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Builds the save name for frame counter knum. A counter of 0 gives fb+".jpg", 7 gives
    ''' fb+"_0007.jpg" and 123 gives fb+"_0123.jpg". LTrim removes the space Str puts before
    ''' non-negative numbers. From 10000 on, kh=-1 tells the caller to stop, and fxb is not changed.
    ''' </summary>
    Private Sub SfileName(ByVal fb As String, ByRef fxb As String, _
                ByRef kh As Integer, ByVal knum As Integer)
        '   保存ファイル名の作成
        Dim ch1 As String
        kh = 0
        If (knum = 0) Then
            fxb = fb + ".jpg"
        Else
            If (knum < 10) Then
                ch1 = "_000" + LTrim(Str(knum))
            Else
                If (knum < 100) Then
                    ch1 = "_00" + LTrim(Str(knum))
                Else
                    If (knum < 1000) Then
                        ch1 = "_0" + LTrim(Str(knum))
                    Else
                        If (knum < 10000) Then
                            ch1 = "_" + LTrim(Str(knum))
                        Else
                            ' The message is shown and Label8 hidden here, so the caller only has
                            ' to leave its loop.
                            kh = -1
                            ch1 = "画像枚数オーバーのため、出力終了！"
                            MsgBox(ch1, MsgBoxStyle.OkOnly, "画像数エラー")
                            Label8.Visible = False
                            Exit Sub
                        End If
                    End If
                End If
            End If
            fxb = fb + ch1 + ".jpg"
        End If
    End Sub
    Private Sub TextDispAll()
        '倍率選択のテキスト表示
        TextBox1.Text = LTrim(Str(DistFactor))
        TextBox2.Text = LTrim(Str(HFactor))
        TextBox3.Text = LTrim(Str(LineWidth))
    End Sub
    ''' <summary>
    ''' Reads the distance factor, height factor and line width from the text boxes. Val gives 0 for
    ''' text that is not a number. Width 5 becomes 3 and 0 becomes 1. After the first draw a changed
    ''' factor sets KparamChange=1; this method never clears it.
    ''' </summary>
    Private Sub TextInputAll()
        '倍率選択の入力
        Dim j As Integer
        Dim rdat, rold(2) As Single
        '
        If (InitFlag > 0) Then
            rold(1) = DistFactor
            rold(2) = HFactor
        End If
        DistFactor = CSng(Val(TextBox1.Text))
        HFactor = CSng(Val(TextBox2.Text))
        LineWidth = CInt(Val(TextBox3.Text))
        If (LineWidth < 1) Then
            LineWidth = 1
        Else
            If (LineWidth > 3) Then
                LineWidth = 3
            End If
        End If
        If (InitFlag > 0) Then
            For j = 1 To 2
                Select Case j
                    Case 1
                        rdat = DistFactor
                    Case 2
                        rdat = HFactor
                End Select
                If (rdat <> rold(j)) Then
                    KparamChange = 1
                End If
            Next j
        End If
    End Sub
    ''' <summary>
    ''' Returns the seconds from date1 to date2 using only the time of day, with exactly 86400 added
    ''' when the calendar dates differ. From 23:59:59.500 to 00:00:00.250 the next day gives
    ''' t1=86399.5 and t3=86400.25, so 0.75.
    ''' </summary>
    Private Function TimeLap(ByVal date1 As Date, ByVal date2 As Date) As Single
        '開始時より計算実行時までの経過時間　（秒単位）　
        Dim t1, t3 As Single

        If date1.Date <> date2.Date Then
            t3 = 86400.0#
        End If
        t1 = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        t1 = t1 + 0.001 * date1.Millisecond

        t3 = t3 + 3600 * date2.Hour + 60 * date2.Minute + date2.Second
        t3 = t3 + 0.001 * date2.Millisecond

        TimeLap = t3 - t1
    End Function
    ''' <summary>
    ''' kind 0 resets TransMatA to TransMat. Any other value sets TransMatA = TransMat x TransMatA.
    ''' For the column vectors of ModelTransA, this applies the newest step after all earlier ones.
    ''' </summary>
    Private Sub TmatAcalc(ByVal kind As Integer)
        '座標変換用行列の計算（図形反転度数を考慮）
        Dim ia(4, 4), sum As Single
        Dim i, j, m As Integer
        If (kind = 0) Then
            For i = 1 To 4
                For j = 1 To 4
                    TransMatA(i, j) = TransMat(i, j)
                Next j
            Next i
        Else
            ' The product goes into ia first, because TransMatA is still being read while the
            ' product is formed.
            For i = 1 To 4
                For j = 1 To 4
                    sum = 0.0#
                    For m = 1 To 4
                        sum = sum + TransMat(i, m) * TransMatA(m, j)
                    Next m
                    ia(i, j) = sum
                Next j
            Next i
            For i = 1 To 4
                For j = 1 To 4
                    TransMatA(i, j) = ia(i, j)
                Next j
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Plays the animation. Fy is opened once, and each selected frame is read forward with
    ''' CfileInput1U and drawn into a fresh bitmap by DrawExecute2. Button2 is hidden and disabled
    ''' during the run and shown again afterwards.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Fontオブジェクトの作成
        Dim fnt As New Font("ＭＳ ゴシック", 9)
        ' Brushオブジェクトの作成
        Dim drb As Brush = New SolidBrush(Color.Green)
        If (KAnal = 0) Then
            ' Kmax is recomputed here, so a changed TimeMax or DTime takes effect on the next run.
            Kmax = CInt(Int(TimeMax / DTime + 0.001))
        End If
        TimeWait = CSng(Val(TextBox7.Text))
        Button2.Enabled = False
        Button2.Visible = False
        '開始
        Dim k, n, kc As Integer
        Dim deltamax As Single
        Dim starttime As Date
        Dim sr As System.IO.StreamReader
        sr = New System.IO.StreamReader(Fy)
        If (KAnal = 0) Then
            kc = Kmax
        Else
            kc = NdivCyc
        End If
        n = 0
        ' Kstep must rise through the loop, because CfileInput1U only reads forward in sr.
        For k = 0 To kc
            If (KAnal = 0) Then
                n = k Mod Nstep
            End If
            If (n = 0 Or k = kc) Then
                ' The wait is measured from before the read, so reading time counts toward
                ' TimeWait. A read slower than TimeWait adds no extra delay.
                If (TimeWait > 0.0#) Then
                    starttime = Now
                End If
                Kstep = k
                Call CfileInput1U(Fy, sr, deltamax)
                ' The loop keeps checking the clock until more than TimeWait seconds have passed
                ' since starttime.
                If (TimeWait > 0.0#) Then
                    Do
                    Loop While TimeLap(starttime, Now) <= TimeWait
                End If
                ' Each frame gets a new bitmap that replaces PicImage and is shown at once.
                PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                PictureBox1.Image = PicImage
                Dim gr1 As Graphics = Graphics.FromImage(PictureBox1.Image)
                gr1.Clear(Color.White)
                Call DrawExecute2(gr1, deltamax)
                gr1.Dispose()
            End If
        Next k
        sr.Close()
        Button2.Enabled = True
        Button2.Visible = True
        MsgBox("アニメーションが終了しました！", MsgBoxStyle.OkOnly, "動作終了")
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub
    ''' <summary>
    ''' Shows all elements again by setting the element range to 1..Nelem and marking each element
    ''' as drawn. It then redraws from scratch: recentre, rotation reset to 30, reprojection and a
    ''' new scale.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim ie As Integer
        KE1 = 1
        KE2 = Nelem
        For ie = 1 To Nelem
            KdrawElem(ie) = 1
        Next ie

        InitFlag = 0
        KmouseDrag = 0
        KindRot = 0
        KparamChange = 1
        ZRotate = 30.0#
        Call InitDrawExe()
    End Sub
    ''' <summary>
    ''' Redraws while keeping the centre and the accumulated rotation, because InitFlag=2 skips the
    ''' setup that uses ZRotate. KparamChange is not set, so a reprojection happens only if
    ''' TextInputAll finds a changed factor.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        '高速再描画
        InitFlag = 2
        ZRotate = 0.0#
        KmouseDrag = 0
        Call InitDrawExe()
    End Sub
    ''' <summary>
    ''' Restores the default factors 3 and 2 and line width 2, and shows them in the text boxes. A
    ''' factor that differs from its old value sets KparamChange=1. Before the first draw, rold
    ''' stays 0, so any nonzero default counts as a change. Nothing is redrawn here; the next draw
    ''' applies the change.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim j As Integer
        Dim rdat, rold(2) As Single
        If (InitFlag > 0) Then
            rold(1) = DistFactor
            rold(2) = HFactor
        End If
        DistFactor = 3.0#
        HFactor = 2.0#
        LineWidth = 2
        Call TextDispAll()
        '
        For j = 1 To 2
            Select Case j
                Case 1
                    rdat = DistFactor
                Case 2
                    rdat = HFactor
            End Select
            If (rdat <> rold(j)) Then
                KparamChange = 1
            End If
        Next j
    End Sub
    ''' <summary>
    ''' Offers a JPEG save name derived from Fm. Fx is set to that default before the dialog opens,
    ''' so a cancel leaves it non-empty and Button7 still has a target.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        '保存ファイル設定
        Dim fxb As String = ""
        Call FileName(Fm, fxb)
        Fx = fxb + ".jpg"
        ' KfileOK is cleared before the dialog and set only by the FileOk handler. So only a
        ' confirmed choice replaces Fx with the chosen path.
        KfileOK = 0
        SaveFileDialog1.Filter = "Jpegファイル(*.jpg)|*.jpg"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fx
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        If (KfileOK > 0) Then
            Fx = SaveFileDialog1.FileName
        Else
            MsgBox("保存ファイル設定が未実施です！", MsgBoxStyle.OkOnly, "ファイル設定エラー")
        End If
    End Sub
    ''' <summary>
    ''' Saves every selected frame as a numbered JPEG. Each frame is drawn off screen into canvas,
    ''' which stays the size the picture box had at the start, and then saved. Names come from
    ''' SfileName with a counter starting at 0, so the first file has no suffix. The loop stops once
    ''' the counter reaches 10000.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        '全分ファイル作成
        Dim fxm As String = ""
        Dim fxb As String = ""
        Dim k, j, kh, kn, kc As Integer
        Dim deltamax As Single
        ' Fontオブジェクトの作成
        Dim fnt As New Font("ＭＳ ゴシック", 9)
        ' Brushオブジェクトの作成
        Dim drb As Brush = New SolidBrush(Color.Green)
        ' Imageオブジェクトの作成
        Dim canvas As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        ' ImageオブジェクトのGraphicsオブジェクトを作成する
        Dim g1 As Graphics = Graphics.FromImage(canvas)

        If (Fx = "") Then
            MsgBox("保存ファイルが設定されていません！", MsgBoxStyle.OkOnly, "保存ファイルエラー")
            Exit Sub
        End If
        ' fxm, the base that FileName derives from Fx, is the stem of every frame name and of the
        ' final Fx.
        Call FileName(Fx, fxm)
        Fx = fxm + ".jpg"
        kn = 0
        If (KAnal = 0) Then
            Kmax = CInt(Int(TimeMax / DTime + 0.001))
        End If
        Button2.Enabled = False
        Button2.Visible = False
        Label8.Visible = True
        '
        Me.Refresh()
        g1.DrawImage(canvas, 0, 0, canvas.Width, canvas.Height)
        '
        Dim sr As System.IO.StreamReader
        sr = New System.IO.StreamReader(Fy)
        If (KAnal = 0) Then
            kc = Kmax
        Else
            kc = NdivCyc
        End If
        j = 0
        ' Frames are read forward through sr in the same order as in Button1, so CfileInput1U can
        ' find each Kstep.
        For k = 0 To kc
            If (KAnal = 0) Then
                j = k Mod Nstep
            End If
            If (j = 0 Or k = kc) Then
                Kstep = k
                Call CfileInput1U(Fy, sr, deltamax)
                g1.Clear(Color.White)
                Call DrawExecute2(g1, deltamax)
                System.Windows.Forms.Application.DoEvents()
                ' Any kh below 0 ends the loop before anything is saved for that frame.
                Call SfileName(fxm, fxb, kh, kn)
                If (kh < 0) Then Exit For
                Fx = fxb
                canvas.Save(Fx, System.Drawing.Imaging.ImageFormat.Jpeg)
                kn = kn + 1
            End If
        Next k
        sr.Close()


        ' Fx goes back to the base name, so a second run numbers its files from the same stem.
        Fx = fxm + ".jpg"
        Label8.Visible = False
        Button2.Enabled = True
        Button2.Visible = True
        MsgBox("スライドのファイル保存が終了しました！", MsgBoxStyle.OkOnly, "動作終了")
        g1.Dispose()
    End Sub
    ''' <summary>
    ''' Switches Kscreen between the full working area, where the picture box is the client area
    ''' less 200 by 152, and a fixed 816x643 window with a 600x450 picture box. OptFileOut is called
    ''' after the toggle. The view then keeps its centre and rotation but is reprojected and
    ''' rescaled for the new plot area.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        '図形サイズ、位置の変更
        If (Kscreen = 0) Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        Call OptFileOut()
        If (Kscreen = 0) Then
            Me.DesktopBounds = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 200, _
                                    Me.ClientSize.Height - 152)
        Else
            Me.SetDesktopBounds(0, 0, 816, 643)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If
        InitFlag = 2
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        ZRotate = 0.0#
        Call DrawAreaSet()
        ' The bitmap is recreated because the picture box size has just changed.
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call InitDrawExe()
    End Sub
    ''' <summary>
    ''' Recentres the model and resets the rotation to 30, like Load, but keeps the current element
    ''' selection. Button3 is the one that restores all elements.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        'ホーム
        ZRotate = 30.0#
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        Call InitDrawExe()
    End Sub
    ''' <summary>
    ''' Only left presses strictly inside the picture box start a gesture. With Shift held, both
    ''' corners are set to the press point to start a rotation drag. Otherwise the press point is
    ''' kept in Xms/Yms and KmouseDrag becomes 1.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        If (e.Button = MouseButtons.Left) Then
            If (KeyShift > 0) Then
                If (e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And _
                            e.Y < PictureBox1.Height) Then
                    Xmb = e.X
                    Ymb = e.Y
                    Xmouse(1) = Xmb
                    Ymouse(1) = Ymb
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb
                End If
            Else
                If (e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And _
                            e.Y < PictureBox1.Height) Then
                    Xmb = e.X
                    Ymb = e.Y
                    Xmouse(1) = Xmb
                    Ymouse(1) = Ymb
                    Xms = Xmb
                    Yms = Ymb
                    KmouseDrag = 1
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' With Shift held, only the end corner follows the cursor and no frame is shown. Otherwise a
    ''' previously drawn frame is erased, the corners are rebuilt, the new frame is drawn, and
    ''' KmouseDrag becomes 2.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim k As Integer
        If (e.Button = MouseButtons.Left) Then
            If (KeyShift > 0) Then
                '部分拡大動作中の場合
                If (e.X <> Xmb Or e.Y <> Ymb) Then
                    If (e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And _
                                        e.Y < PictureBox1.Height) Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                    End If
                End If
            Else
                If (e.X <> Xmb Or e.Y <> Ymb) Then
                    If (e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And _
                                        e.Y < PictureBox1.Height) Then
                        ' The old frame is erased by drawing it again before the corners change,
                        ' because DrawFocusRect2 reads Xmouse and Ymouse.
                        If (KmouseDrag > 1) Then
                            Call DrawFocusRect2()
                            KmouseDrag = 1
                        End If
                        Xmb = e.X
                        Ymb = e.Y
                        ' The frame runs from the press point to the cursor, smaller corner first.
                        Xmouse(1) = Xms
                        Ymouse(1) = Yms
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                        ' With press point (100,80) and cursor (40,120), the corners become
                        ' Xmouse=(40,100) and Ymouse=(80,120).
                        If (Xmouse(1) > Xmouse(2)) Then
                            k = CInt(Xmouse(1))
                            Xmouse(1) = Xmouse(2)
                            Xmouse(2) = k
                        End If
                        If (Ymouse(1) > Ymouse(2)) Then
                            k = CInt(Ymouse(1))
                            Ymouse(1) = Ymouse(2)
                            Ymouse(2) = k
                        End If
                        XYfocus.X = CInt(Xmouse(1))
                        XYfocus.Y = CInt(Ymouse(1))
                        XYfocus.Width = CInt(Xmouse(2) - Xmouse(1))
                        XYfocus.Height = CInt(Ymouse(2) - Ymouse(1))
                        Call DrawFocusRect2()
                        KmouseDrag = 2
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Left release ends a gesture. In Shift mode, the drag chooses a rotation that is folded into
    ''' TransMatA before a redraw with reprojection. Otherwise the user is asked whether to zoom
    ''' into the dragged rectangle. A confirmed zoom with elements inside narrows the element range
    ''' and redraws from scratch; a cancel or an empty selection just repaints.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        '　右クリックで，部分拡大
        Dim keOld1, keOld2, kd As Integer
        Dim kn, kc, ka(3) As Integer
        Dim yc1, yc2, hhk, yhk As Single
        Dim yw1, yw2, zk As Single
        Dim xp1, yp1, xp2, yp2 As Single
        Dim TransMat3(4, 4) As Single
        Dim drawk As Integer
        Dim drawins() As Integer
        Dim dc As Single

        ' PictureBox1をクリックする
        Dim g1 As Graphics = PictureBox1.CreateGraphics
        If (e.Button = MouseButtons.Left) Then
            If (KeyShift > 0) Then
                KindRot = 1
                InitFlag = 2
                kn = CInt(Xmouse(2) - Xmouse(1))
                kc = CInt(Ymouse(2) - Ymouse(1))
                ' Drags of 50 pixels or less in both directions are ignored, and the corners are
                ' kept for the next gesture.
                If (Abs(kn) > 50 Or Abs(kc) > 50) Then
                    yc1 = 0.2 * PictureBox1.Width
                    yc2 = 0.8 * PictureBox1.Width
                    yw1 = 0.2 * PictureBox1.Height
                    yw2 = 0.8 * PictureBox1.Height
                    ' A drag that stays within the top or bottom 20% of the height passes 3*kn/50
                    ' as the third angle of TmatrixCalD. A 100-pixel horizontal drag gives 6.
                    If ((Ymouse(1) < yw1 And Ymouse(2) < _
                         yw1) Or (Ymouse(1) > yw2 And Ymouse(2) > _
                                  yw2)) Then
                        zk = 3 * kn / 50
                        Call TmatrixCalD(0.0#, 0.0#, zk, TransMat)
                        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                    Else
                        ' A drag that stays within the left or right 20% of the width uses the
                        ' vertical drag length as the first angle of TmatrixCalD instead.
                        If ((Xmouse(1) < yc1 And Xmouse(2) < _
                           yc1) Or (Xmouse(1) > yc2 And Xmouse(2) > _
                                    yc2)) Then
                            zk = 3 * kc / 50
                            Call TmatrixCalD(zk, 0.0#, 0.0#, TransMat)
                            Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        Else
                            ' hhk and yhk are twice the midpoint of the drag, so comparing them
                            ' with the full width and height tests the midpoint against the
                            ' centre. The quadrants are coded: top-left 2, top-right 1,
                            ' bottom-left 3, bottom-right 4.
                            hhk = Xmouse(1) + Xmouse(2)
                            yhk = Ymouse(1) + Ymouse(2)
                            If (yhk < PictureBox1.Height) Then
                                If (hhk < PictureBox1.Width) Then
                                    ka(1) = 2
                                Else
                                    ka(1) = 1
                                End If
                            Else
                                If (hhk < PictureBox1.Width) Then
                                    ka(1) = 3
                                Else
                                    ka(1) = 4
                                End If
                            End If
                            ' RotateCalc returns the angle in dc. If it sets ka(1) to 0 or less,
                            ' the gesture is dropped.
                            Call RotateCalc(ka(1), dc)
                            If (ka(1) <= 0) Then g1.Dispose() : Exit Sub
                            '視点の仰角度計算
                            EyeAngle = Atan(Eyeh / Rlenmodel) * 180.0 / Pai

                            ' The dc turn is wrapped between tilts of 90-EyeAngle and EyeAngle-90,
                            ' and TmatMulti combines the three into TransMat. Eyeh and Rlenmodel
                            ' are both Rlenmax times a factor, so EyeAngle depends only on
                            ' HFactor/DistFactor.
                            Call TmatrixCalE(90.0 - EyeAngle, 0.0#, 0.0#, TransMat)
                            Call TmatrixCalD(0.0#, 0.0#, dc, TransMat3)
                            Call TmatMulti(TransMat, TransMat3)
                            Call TmatrixCalE(EyeAngle - 90.0, 0.0#, 0.0#, TransMat)
                            Call TmatMulti(TransMat3, TransMat)
                            Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        End If
                    End If
                    ' The step is folded into TransMatA. KparamChange=2 then reprojects and
                    ' rescales while keeping the eye height.
                    Call TmatAcalc(1)
                    KparamChange = 2
                    Call InitDrawExe()
                    ' Moving the start corner to the end lets the next drag start from where this
                    ' one stopped.
                    Xmouse(1) = Xmouse(2)
                    Ymouse(1) = Ymouse(2)
                End If
            Else
                ' drawk becomes 1 only when the zoom is confirmed and at least one element is
                ' found inside the rectangle.
                drawk = 0
                KindRot = 0
                Call DrawFocusRect(g1)
                xp1 = Xmouse(1)
                yp1 = Ymouse(1)
                xp2 = Xmouse(2)
                yp2 = Ymouse(2)

                If (e.Button = MouseButtons.Left) Then
                    kn = MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大")
                    If (kn = MsgBoxResult.Yes) Then
                        Xmouse(1) = xp1
                        Ymouse(1) = yp1
                        Xmouse(2) = xp2
                        Ymouse(2) = yp2
                        ' The drawn-flags for the current range are saved first, so they can be
                        ' restored if ElemSearch finds nothing.
                        Call MouseCalc()
                        keOld1 = KE1
                        keOld2 = KE2
                        ReDim drawins(Nelem)
                        For kd = keOld1 To keOld2
                            drawins(kd) = KdrawElem(kd)
                        Next kd
                        Call ElemSearch(KE1, KE2, Xscreen, Yscreen)
                        ' A KE1 below 1 from ElemSearch means nothing was selected, and the
                        ' previous range and flags are put back.
                        If (KE1 < 1) Then
                            MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
                            KE1 = keOld1
                            KE2 = keOld2
                            For kd = keOld1 To keOld2
                                KdrawElem(kd) = drawins(kd)
                            Next kd
                        Else
                            drawk = 1
                        End If
                    End If
                End If
                If (drawk = 0) Then
                    Call ReDrawExe()
                Else
                    ' KmouseDrag=1 with InitFlag=0 makes DrawExecute skip recentring but reproject
                    ' and rescale the selected elements.
                    KmouseDrag = 1
                    InitFlag = 0
                    KparamChange = 1
                    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                    Call InitDrawExe()
                End If
                ' Cleared after the draw, so the next DrawExecute can recentre again.
                KmouseDrag = 0
            End If
        End If
        g1.Dispose()
    End Sub
    ''' <summary>
    ''' Any key pressed while Shift is down switches on rotate mode.
    ''' </summary>
    Private Sub Bars3VRPos9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If ((e.Modifiers And Keys.Shift) = Keys.Shift) Then
            KeyShift = 1
        End If
    End Sub
    ''' <summary>
    ''' Releasing any key, not only Shift, switches rotate mode off.
    ''' </summary>
    Private Sub Bars3VRPos9_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        KeyShift = 0
    End Sub
    ''' <summary>
    ''' Sets up the window, then checks the result file by reading every selected frame through
    ''' CfileInput2U. Any exception during that read closes the form with a message. It then derives
    ''' the displacement scale and draws the first view with all setup steps.
    ''' </summary>
    Private Sub Bars3VRPos9_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The second set of arrays is sized to Npoint, and nodes use indexes 1 to Npoint.
        ReDim Xmouse(2)
        ReDim Ymouse(2)
        ReDim Xmodel2(Npoint)
        ReDim Ymodel2(Npoint)
        ReDim Zmodel2(Npoint)
        ReDim Xscreen2(Npoint)
        ReDim Yscreen2(Npoint)
        ReDim Xview2(Npoint)
        ReDim Yview2(Npoint)
        ReDim Zview2(Npoint)

        If (Kscreen = 0) Then
            Me.DesktopBounds = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 200, _
                                    Me.ClientSize.Height - 152)
        Else
            Me.SetDesktopBounds(0, 0, 816, 643)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If
        Label8.Visible = False
        Label1.Text = Title
        '
        If (KAnal = 0) Then
            Label16.Text = "時間ステップの待ち時間（秒）"
        Else
            Label16.Text = "角度ステップの待ち時間（秒）"
        End If

        DispRatio = 0.051948052
        Rlenmax = 0.0#
        ' DistFactor keeps a nonzero value set before this form opened; only 0 is replaced by the
        ' defaults.
        If (DistFactor = 0.0#) Then
            DistFactor = 3.0#
            HFactor = 2.0#
        End If
        LineWidth = 2

        Call TextDispAll()

        TimeWait = 0.1
        TextBox7.Text = Str(TimeWait)
        If (KAnal = 0) Then
            Kmax = CInt(Int(TimeMax / DTime + 0.001))
        End If
        'ファイルの存在確認
        Dim kf As Integer = 0
        Dim deltamax As Single
        Try
            Call CfileInput2U(Fy, deltamax)
        Catch ex As Exception

            kf = -1
        End Try
        If (kf < 0) Then
            MsgBox("結果ファイルの読み込みでエラーになりました！", _
                     MsgBoxStyle.OkOnly, "データエラー")
            Close()
            Exit Sub
        End If
        ' DispRateAnim receives the starting DispRatio with the largest displacement component.
        ' The DispRatio that follows is shown in TextBox4.
        Call DispRateAnim(DispRatio, deltamax)
        TextBox4.Text = Str(DispRatio)
        '
        ReDim Xnew(Npoint)
        ReDim Ynew(Npoint)
        ReDim Znew(Npoint)

        ' These flags ask for a full first draw: recentre, rotation 30, reprojection and scaling.
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30.0#
        Call DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call InitDrawExe()
    End Sub
    ''' <summary>
    ''' Keeps the window at least 816x643, fits the picture box to the client area, and redraws with
    ''' reprojection and a fresh bitmap while keeping centre and rotation. Nothing happens before
    ''' the first draw has set InitFlag.
    ''' </summary>
    Private Sub Bars3VRPos9_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        Dim gr1 As Graphics
        If (InitFlag > 0) Then
            If (Me.Width < 816) Then
                Me.Width = 816
            End If
            If (Me.Height < 643) Then
                Me.Height = 643
            End If
            PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 200, _
                                    Me.ClientSize.Height - 152)

            InitFlag = 2
            KparamChange = 1
            KindRot = 1
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            gr1 = Graphics.FromImage(PictureBox1.Image)
            Call DrawAreaSet()
            gr1.Clear(Color.White)
            Call DrawExecute(gr1)
            gr1.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Marks a confirmed save dialog for Button6.
    ''' </summary>
    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        ' Opens a MouseShift window without waiting for it to close.
        Dim mouseshift1 As New MouseShift
        mouseshift1.Show()
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        '変位の倍率変更時の図形の再描画
        DispRatio = CSng(Val(TextBox4.Text))
        ' Val of text that is not a number gives 0, so every frame then shows the undeformed
        ' shape.
        KmouseDrag = 0
        ' InitFlag=0 with KmouseDrag=0 recentres the model and resets the rotation to ZRotate, and
        ' KparamChange=1 projects it again and refits the scale to the frames at the new ratio.
        InitFlag = 0
        KparamChange = 1
        KmousePoint = 0
        '全要素表示・目的の変位レベルでの初期図形描画
        MsgBox("変位作画の倍率を更新しました。", MsgBoxStyle.OkOnly, "変更実施")
        ' The message box appears before the redraw, which happens once it is dismissed.
        Call InitDrawExe()
    End Sub
End Class
