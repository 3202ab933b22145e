' Draws a three-dimensional bar model as a perspective line drawing into an off-screen bitmap
' shown in PictureBox1, and lets the user zoom, pan, rotate, pick elements, step back through
' earlier views and print. Load sets the window layout, defaults and flags, then calls
' InitDrawExe, which runs DrawExecute: read the controls, optionally re-center and pre-rotate the
' model, recompute the projection when KparamChange is set, paint with PictDraw, and push the view
' settings onto a nine-slot history that Button6 replays. The flags InitFlag, KparamChange,
' KmouseDrag, KindRot and Kbackward decide which of those steps a redraw repeats, so each event
' handler sets them before drawing. Wheel zoom and middle-button panning only repaint the cached
' bitmap scaled by DrawRatio and offset by Xmove and Ymove, while the pixel-to-model conversions
' undo that scale and offset first.
Imports System.Drawing.Printing
Imports System.Drawing.Text

Public Class Bars3VRDraw

    ' 変数宣言
    Dim PicImage As System.Drawing.Bitmap
    ''' <summary>
    ''' 0 makes DrawExecute recompute the axis ranges and re-center the model; InitDrawExe sets it
    ''' to 2 after each draw, and TextInputAll and ResizeEnd act only once it is above 0.
    ''' </summary>
    Dim InitFlag As Integer
    ''' <summary>
    ''' Button6 sets this to -1 while it replays a stored view, so DrawExecute does not push that
    ''' view onto the history again.
    ''' </summary>
    Dim Kbackward As Integer
    Dim KdispBound As Integer
    Dim KdispENum As Integer
    Dim KdispEP1 As Integer
    Dim KdispLoad As Integer
    Dim KdispMNum As Integer
    Dim KdispPNum As Integer
    Dim KdispSpring As Integer
    Dim KeyShift As Integer
    ''' <summary>
    ''' Nonzero for rotation and layout redraws, which keeps DrawExecute from pushing a history
    ''' entry; DrawExecute resets it to 0 after each draw.
    ''' </summary>
    Dim KindRot As Integer
    ''' <summary>
    ''' 1 after a plain left press starts a zoom frame, 2 once a frame has been drawn on screen and
    ''' must be erased before the next one; a nonzero value at InitFlag 0 keeps DrawExecute from
    ''' re-centering the model.
    ''' </summary>
    Dim KmouseDrag As Integer
    ''' <summary>
    ''' 0 reuses the last projection, 1 recomputes it and resets Eyeh from HFactor, 2 recomputes it
    ''' but keeps the current Eyeh, as the Shift-drag rotation needs.
    ''' </summary>
    Dim KparamChange As Integer
    ''' <summary>
    ''' Index of the newest history slot, 0 to 8; callers increment it before drawing, and
    ''' DrawExecute folds a value of 9 back to 8.
    ''' </summary>
    Dim Nstore As Integer

    ''' <summary>
    ''' Scale at which the bitmap is painted onto the control; the wheel multiplies it by 1.1 or 0.9
    ''' and InitDrawExe resets it to 1.
    ''' </summary>
    Dim DrawRatio As Single
    ''' <summary>
    ''' Middle-button press point, the origin of the pan delta.
    ''' </summary>
    Dim Xm0 As Single
    Dim Ym0 As Single
    ''' <summary>
    ''' Last middle-button position accepted past the 5-pixel dead zone, and the end point of the
    ''' committed pan.
    ''' </summary>
    Dim Xm1 As Single
    Dim Ym1 As Single
    ''' <summary>
    ''' Last left-button position seen, used to skip move events that did not change the point.
    ''' </summary>
    Dim Xmb As Single
    Dim Ymb As Single
    ' The press point of a zoom drag, the fixed corner of its frame.
    Dim Xms As Single
    Dim Yms As Single
    ''' <summary>
    ''' Pixel offset of the bitmap inside PictureBox1 while it is panned or zoomed.
    ''' </summary>
    Dim Xmove As Single
    Dim Ymove As Single
    Dim XYfocus As Rectangle
    ''' <summary>
    ''' The *Store arrays hold one view per history slot, indexes 0 to 8; each slot is written by
    ''' DrawExecute and read back by Button6.
    ''' </summary>
    Dim KdispBStore(8) As Integer
    Dim KdispEP1Store(8) As Integer
    Dim KdispEStore(8) As Integer
    Dim KdispLStore(8) As Integer
    Dim KdispMStore(8) As Integer
    Dim KdispPStore(8) As Integer
    Dim KdispSpStore(8) As Integer
    ''' <summary>
    ''' Per slot, the draw flag of each element; Load sizes it to 8 by Nelem.
    ''' </summary>
    Dim KdrawStore(,) As Integer
    Dim KE1Store(8) As Integer
    Dim KE2Store(8) As Integer
    ''' <summary>
    ''' Per element, 1 when the element carries a surface load.
    ''' </summary>
    Dim KelemLoad() As Integer
    Dim KMDragStore(8) As Integer
    Dim KmouseEStore(8) As Integer
    ''' <summary>
    ''' Per node, 1 for a restrained node, 2 for a spring node, 0 otherwise.
    ''' </summary>
    Dim KpointBound() As Integer
    ''' <summary>
    ''' Per node, 1 when the node carries a point load.
    ''' </summary>
    Dim KpointLoad() As Integer
    Dim KsizeStore(8) As Integer
    Dim DistFStore(8) As Single
    Dim HFactStore(8) As Single

    ' Bars3VRDrawクラス
    Public Sub New()

        ' このクラスは Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ' Boundary条件設定
    Private Sub CondSet()

        ' Rebuilds the per-node and per-element marker flags from the boundary, spring and load
        ' lists; DrawExecute has just reallocated the arrays, so all flags start at 0.
        Dim k, m As Integer

        If Nbound > 0 Then
            For k = 1 To Nbound
                m = Nrest(k)
                KpointBound(m) = 1
            Next
        End If

        ' This loop runs after the restraint loop, so a node that is in both lists ends with 2 and
        ' is drawn as a spring node.
        If Nspring > 0 Then
            For k = 1 To Nspring
                m = KPspring(k, 1)
                KpointBound(m) = 2
            Next
        End If

        If Nforce > 0 Then
            For k = 1 To Nforce
                m = KPforce(k)
                KpointLoad(m) = 1
            Next
        End If

        If Nsurf > 0 Then
            For k = 1 To Nsurf
                m = KEsurf(k)
                KelemLoad(m) = 1
            Next
        End If

    End Sub

    ' 線と点の距離計算
    Private Sub DistCalc(ByRef kh As Integer, ByRef h As Single, _
        ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, _
        ByVal y2 As Single, ByVal xb As Single, ByVal yb As Single)

        ' Decides whether the point (xb, yb) lies close to the segment from (x1, y1) to (x2, y2);
        ' all values are in the same screen-model units that MouseCalc2 returns.
        Dim a, b, c, d, ea, ed As Single
        Dim her As Single
        Dim wid As Single

        ' Tolerance ratio: the point must be within the segment's extent and closer than 10% of
        ' the segment's length.
        her = 0.1

        kh = 0
        h = 0.0

        ' c is negative or zero when xb lies between x1 and x2; d does the same test for y.
        c = (x1 - xb) * (x2 - xb)
        d = (y1 - yb) * (y2 - yb)
        ' (a, b) is a normal to the segment and wid is its length, since the normal has the same
        ' length as the segment.
        a = y2 - y1
        b = -(x2 - x1)
        wid = Math.Sqrt(a * a + b * b)
        ed = her * wid
        ' A nearly horizontal segment (|a| under 10% of its length) is checked only against its
        ' x-range, a nearly vertical one only against its y-range, and any other against both, so
        ' thin segments are not rejected on their thin axis.
        If Math.Abs(a) < ed Then
            If c > 0.0 Then Exit Sub
        ElseIf Math.Abs(b) < ed Then
            If d > 0.0 Then Exit Sub
        Else
            If c > 0.0 Or d > 0.0 Then Exit Sub
        End If
        ea = -b * y1 - a * x1
        ' Perpendicular distance from the point to the infinite line: for (0,0)-(10,0) and point
        ' (5, 0.5), a=0, b=-10, wid=10, c=-25 passes the range test, h=|-5|/10=0.5, and
        ' 0.5/10=0.05 < 0.1 gives kh=1.
        h = Math.Abs(a * xb + b * yb + ea) / Math.Sqrt(a * a + b * b)
        If h / wid < her Then kh = 1

    End Sub

    ' 描画範囲の設定
    Private Sub DrawAreaSet()

        ' Keeps a 40-pixel margin on every side; MouseCalc2 and the title position in PictDraw
        ' depend on these bounds.
        Xlower = 40
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40

    End Sub

    ' 構造図の描画実行
    Private Sub DrawExecute(ByRef gr As System.Drawing.Graphics)

        Dim charb(3) As Integer
        Dim x(2) As Single
        Dim y(2) As Single
        Dim errsiz As Single
        Dim fontsiz As Single
        Dim k, m, k1, k2 As Integer
        Dim kx, ky As Single
        Dim xd, xfx, yd1, yfy As Single
        Dim z0 As Single
        Dim ssx, ssy As Single

        ' モデル座標計算
        If KmouseDchange > 0 Then
            ' The flag arrays are reallocated with all entries at 0 and rebuilt only while
            ' KmouseDchange is set; KpointLoad and KelemLoad are allocated only when their lists
            ' are non-empty, so PictDraw tests those counts before reading them.
            ReDim KpointBound(Npoint)
            If Nforce > 0 Or Nspring > 0 Then ReDim KpointLoad(Npoint)
            If Nsurf > 0 Then ReDim KelemLoad(Nelem)
            CondSet()
            KmouseDchange = 0
        End If

        ' Device resolution and the drawable width and height are passed to DrawScale for the
        ' screen scale.
        xd = gr.DpiX
        yd1 = gr.DpiY
        xfx = Xupper - Xlower
        yfy = Yupper - Ylower

        ' *****  パラメータ入力  *****
        ParamInp()

        ' *****  座標軸原点の決定と視線の移動  ********
        If InitFlag = 0 Then
            ' AxisCheck returns z0, which becomes Rlenmax when Rlenmax is still 0.
            AxisCheck(KE1, KE2, z0, Xdata, Ydata, Zdata)
            If Rlenmax = 0 Then
                Rlenmax = z0
            End If
            ' After a zoom, MouseUp sets KmouseDrag to 1, so the model keeps its current center
            ' and orientation and only the axis check above runs again.
            If KmouseDrag = 0 Then
                ' 座標軸原点の決定と座標変換
                For k = 1 To 3
                    ' Moves the model so the middle of its bounding box is the origin: a range of
                    ' 0 to 10 on an axis becomes -5 to 5.
                    CenterPos(k) = 0.5 * (AxisMin(k) + AxisMax(k))
                Next
                For k = 1 To Npoint
                    Xmodel(k) = Xdata(k) - CenterPos(1)
                    Ymodel(k) = Ydata(k) - CenterPos(2)
                    Zmodel(k) = Zdata(k) - CenterPos(3)
                Next
                ' Eye height is HFactor times the model size, so HFactor 2 puts the eye at twice
                ' Rlenmax.
                Eyeh = Rlenmax * HFactor
                ' 視線の移動
                TmatrixCalD(0.0!, 0.0!, ZRotate, TransMat)
                ' Applies the starting turn of ZRotate (30 after Load, Button3 and Button8) to the
                ' centered model.
                ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
            End If
        End If

        ' ******  部品の座標計算 ********
        If KparamChange > 0 Then
            ' Only a full parameter change resets Eyeh; rotation redraws use 2 and keep the eye
            ' height they already have.
            If KparamChange = 1 Then Eyeh = Rlenmax * HFactor
            ' The eye distance is DistFactor times the model size, so DistFactor 3 sets Rlenmodel
            ' to three times Rlenmax.
            Rlenmodel = Rlenmax * DistFactor
            CoordiChange(Rlenmodel)
            ' Recomputes the perspective, the screen-axis limits, the drawing scale and the
            ' element order, in that order, because each step reads the results of the one before.
            z0 = 0.8 * Rlenmax
            PerspecCalc(KE1, KE2, z0, Xview, Yview, Zview, Xscreen, Yscreen)
            AxisCheckS(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax, Xscreen, Yscreen)
            DrawScale(xd, yd1, xfx, yfy, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            ElemSort(KE1, KE2)
        End If

        ' ******  部品の描画指定座標内への配置 ********
        PictDraw(gr)

        ' Stores the view as history slot Nstore, except for rotation or layout redraws and during
        ' a Button6 replay.
        If KindRot = 0 And Kbackward = 0 Then
            ' When a ninth step is reached, slots 1 to 8 move down into 0 to 7, dropping the
            ' oldest, and Nstore goes back to 8; for example, at Nstore 9 slot 8 is copied to 7
            ' and the new view is written into slot 8.
            If Nstore > 8 Then
                Nstore = 8
                For k = 1 To Nstore
                    m = k - 1
                    For k1 = 1 To Nelem
                        KdrawStore(m, k1) = KdrawStore(k, k1)
                    Next
                    KE1Store(m) = KE1Store(k)
                    KE2Store(m) = KE2Store(k)
                    KdispEP1Store(m) = KdispEP1Store(k)
                    KdispEStore(m) = KdispEStore(k)
                    KdispPStore(m) = KdispPStore(k)
                    KdispMStore(m) = KdispMStore(k)
                    KMDragStore(m) = KMDragStore(k)
                    KmouseEStore(m) = KmouseEStore(k)
                    KsizeStore(m) = KsizeStore(k)
                    DistFStore(m) = DistFStore(k)
                    HFactStore(m) = HFactStore(k)
                    KdispBStore(m) = KdispBStore(k)
                    KdispLStore(m) = KdispLStore(k)
                    KdispSpStore(m) = KdispSpStore(k)
                Next
            End If
            ' Only the element flags in KE1..KE2 are stored; Button6 restores the same range.
            For k1 = KE1 To KE2
                KdrawStore(Nstore, k1) = KdrawElem(k1)
            Next
            KE1Store(Nstore) = KE1
            KE2Store(Nstore) = KE2
            KdispEP1Store(Nstore) = KdispEP1
            KdispEStore(Nstore) = KdispENum
            KdispPStore(Nstore) = KdispPNum
            KdispMStore(Nstore) = KdispMNum
            KMDragStore(Nstore) = KmouseDrag
            KmouseEStore(Nstore) = KmouseElem
            KsizeStore(Nstore) = KnumSize
            DistFStore(Nstore) = DistFactor
            HFactStore(Nstore) = HFactor
            KdispBStore(Nstore) = KdispBound
            KdispLStore(Nstore) = KdispLoad
            KdispSpStore(Nstore) = KdispSpring
        End If

        ' Clears the one-shot flags so the next redraw reuses the projection unless an event sets
        ' them again.
        KparamChange = 0
        KindRot = 0
        Application.DoEvents()

    End Sub

    ' マウスドラッグのフォーカス矩形再描画実行
    Private Sub DrawFocusRect2()

        Dim p1 As System.Drawing.Point
        Dim p2 As System.Drawing.Point
        Dim XYfocus2 As Rectangle

        ' Orders the two corners so the rectangle has a non-negative width and height.
        If Xmouse(1) <= Xmouse(2) Then
            p1.X = Xmouse(1)
            p2.X = Xmouse(2)
        Else
            p1.X = Xmouse(2)
            p2.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            p1.Y = Ymouse(1)
            p2.Y = Ymouse(2)
        Else
            p1.Y = Ymouse(2)
            p2.Y = Ymouse(1)
        End If

        ' DrawReversibleFrame works in screen coordinates, so the corners are converted from
        ' client coordinates; drawing the same frame twice restores the pixels under it, which is
        ' how MouseMove erases the previous frame.
        p1 = PictureBox1.PointToScreen(p1)
        p2 = PictureBox1.PointToScreen(p2)

        XYfocus2.X = p1.X
        XYfocus2.Y = p1.Y
        XYfocus2.Width = p2.X - p1.X
        XYfocus2.Height = p2.Y - p1.Y
        ControlPaint.DrawReversibleFrame( _
            XYfocus2, Color.DarkGray, FrameStyle.Dashed)

    End Sub

    'ピクチャーボックス内への描画実行　イメージ
    Private Sub InitDrawExe()

        ' Full redraw into the bitmap at the unzoomed position: pan and zoom are reset and
        ' InitFlag becomes 2, so later redraws do not re-center the model.
        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        DrawExecute(gr)
        DrawRatio = 1.0
        InitFlag = 2
        Xmove = 0.0
        Ymove = 0.0
        gr.Dispose()
        Application.DoEvents()

    End Sub

    ' マウス座標変換
    Private Sub MouseCalc2(ByVal xa As Single, _
        ByRef xb As Single, ByVal ya As Single, ByRef yb As Single)

        ' Turns a bitmap pixel back into screen-model coordinates; Cfix divides y when below 1 and
        ' multiplies x otherwise, and y is flipped because pixel y grows downward. With Cfix 1,
        ' Xlower 40, XYscale 2 and XaxisMin -5, pixel x 60 maps to 20/2 - 5 = 5.
        If Cfix < 1.0 Then
            xb = (xa - Xlower) / XYscale + XaxisMin
            yb = (Yupper - ya) / XYscale / Cfix + YaxisMin
        Else
            xb = Cfix * (xa - Xlower) / XYscale + XaxisMin
            yb = (Yupper - ya) / XYscale + YaxisMin
        End If

    End Sub

    ' マウスクリック要素の探索
    Private Sub MouseElemSearch(ByVal k1 As Integer, ByVal k2 As Integer, _
        ByRef kx As Integer, ByVal xb As Single, ByVal yb As Single)

        Dim k As Integer
        Dim kelem, khit, mai As Integer
        Dim x1, x2, y1, y2, hb, heibk As Single
        Dim kh As Integer
        Dim h As Single

        ' Returns in kx the closest drawn element in k1..k2 that DistCalc accepts, or 0 when none
        ' is accepted; mai marks the first hit and heibk holds the best distance so far.
        kx = 0
        mai = 0

        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                khit = 0
                kelem = NNelem(k, 1)
                x1 = Xscreen(kelem)
                y1 = Yscreen(kelem)
                kelem = NNelem(k, 2)
                x2 = Xscreen(kelem)
                y2 = Yscreen(kelem)
                DistCalc(kh, h, x1, y1, x2, y2, xb, yb)
                If kh > 0 Then
                    If mai = 0 Then
                        khit = 1
                    ElseIf h < heibk Then
                        khit = 1
                    End If
                    If khit > 0 Then
                        mai = 1
                        kx = k
                        heibk = h
                    End If
                End If
            End If
        Next

    End Sub

    ' パラメータの表示
    Private Sub ParamDisp()

        ' ******* パラメータの表示 ******
        TextDispAll()

        ' **** 部品表示の項目 ****
        If KdispBound = 0 Then
            ' Copies the display flags into the check boxes: 1 bounds, 2 loads, 7 springs, 3
            ' element numbers, 4 node numbers, 5 material numbers, 6 element-end markers.
            CheckBox1.Checked = False
        Else
            CheckBox1.Checked = True
        End If
        If KdispLoad = 0 Then
            CheckBox2.Checked = False
        Else
            CheckBox2.Checked = True
        End If
        If KdispSpring = 0 Then
            CheckBox7.Checked = False
        Else
            CheckBox7.Checked = True
        End If
        If KdispENum = 0 Then
            CheckBox3.Checked = False
        Else
            CheckBox3.Checked = True
        End If
        If KdispPNum = 0 Then
            CheckBox4.Checked = False
        Else
            CheckBox4.Checked = True
        End If
        If KdispMNum = 0 Then
            CheckBox5.Checked = False
        Else
            CheckBox5.Checked = True
            ' Clears the element-number flag in memory only; CheckBox3 was set earlier, and the
            ' next ParamInp reads the flag back from that box.
            KdispENum = 0
        End If
        If KdispEP1 = 0 Then
            CheckBox6.Checked = False
        Else
            CheckBox6.Checked = True
        End If

    End Sub

    ' パラメータの入力
    Private Sub ParamInp()

        ' ******* パラメータの入力 ******
        TextInputAll()

        ' **** 部品表示の項目 ****
        If CheckBox1.Checked = True Then
            ' The check boxes are the source of each display flag; every DrawExecute reads all
            ' seven again.
            KdispBound = 1
        Else
            KdispBound = 0
        End If

        If CheckBox2.Checked = True Then
            KdispLoad = 1
        Else
            KdispLoad = 0
        End If

        If CheckBox7.Checked = True Then
            KdispSpring = 1
        Else
            KdispSpring = 0
        End If

        If CheckBox3.Checked = True Then
            KdispENum = 1
        Else
            KdispENum = 0
        End If

        If CheckBox4.Checked = True Then
            KdispPNum = 1
        Else
            KdispPNum = 0
        End If

        If CheckBox5.Checked = True Then
            KdispMNum = 1
        Else
            KdispMNum = 0
        End If

        If CheckBox6.Checked = True Then
            KdispEP1 = 1
        Else
            KdispEP1 = 0
        End If

    End Sub

    ' 部品数の描画実行
    Private Sub PictDraw(ByRef gr As System.Drawing.Graphics)

        Dim k, ke0, kp, k2, ke, k0 As Integer
        Dim r, xs, ys, rr, xss, yss As Single
        Dim str1 As String

        Dim charb(3) As Integer
        Dim x(2) As Single
        Dim y(2) As Single

        ' A size of 0 or less, as Val gives for empty or non-numeric text, falls back to 8.
        If KnumSize < 1 Then
            KnumSize = 8
        End If
        ' The bold labels are about 20% larger: size 8 gives 10.1.
        KnumSb = KnumSize * 1.2 + 0.5

        Dim pt1, pt2 As System.Drawing.Point

        ' 　表示フォントと色
        Dim fontb1 As Font = New Font("ＭＳ ゴシック", KnumSize)
        Dim fontb2 As Font = New Font("ＭＳ ゴシック", KnumSb, FontStyle.Bold)
        Dim titfont As Font = New Font("ＭＳ ゴシック", 10)

        Dim myBrush1 As Brush = New SolidBrush(Color.Black)
        Dim myBrush2 As Brush = New SolidBrush(Color.Violet)

        ' 　線の太さと色
        Dim mycol1 As System.Drawing.Color
        Dim mypen1 As Pen = New Pen(Color.Black, 2)
        Dim mypen2 As Pen = New Pen(Color.Black, 4)

        ' ****** 表題の出力 ******
        str1 = "X座標 " + Str(AxisMin(1)) + "～" + Str(AxisMax(1))
        str1 = str1 + "    Y座標 " + Str(AxisMin(2)) + "～" + Str(AxisMax(2))
        str1 = str1 + "    Z座標 " + Str(AxisMin(3)) + "～" + Str(AxisMax(3))
        ' The title line lists the coordinate range of each axis; Ylower - 30 places it 10 pixels
        ' from the top.
        gr.DrawString(str1, titfont, myBrush1, 10, Ylower - 30)

        ' ++++++  各部品の探索と表示  +++++++
        For ke0 = 1 To NEdraw

            ' Elements are painted in KEorder order, so later entries are drawn over earlier ones.
            ke = KEorder(ke0)

            ' 節点番号、要素番号、材料番号の表示指定
            If KdispPNum > 0 Or ke = KmouseElem Then
                ' The element picked with the right button always shows its node, element and
                ' material numbers, whatever the check boxes say.
                charb(1) = 1
            Else
                charb(1) = 0
            End If
            If KdispENum > 0 Or ke = KmouseElem Then
                charb(2) = 1
            Else
                charb(2) = 0
            End If
            If KdispMNum > 0 Or ke = KmouseElem Then
                charb(3) = 1
            Else
                charb(3) = 0
            End If

            ' ******* 要素の探索と表示 *******
            For k0 = 1 To 2
                ' XYCalc turns each end node's screen-model coordinates into pixels in place;
                ' x(1..2) and y(1..2) keep the two ends for the element line.
                kp = NNelem(ke, k0)
                xs = Xscreen(kp)
                ys = Yscreen(kp)
                XYCalc(xs, ys)
                x(k0) = xs
                y(k0) = ys

                ' 節点番号の表示
                If charb(1) > 0 Then
                    ' Four white copies offset by one pixel make a halo so the black number stays
                    ' readable over lines; nodes are handled once per element, so a shared node is
                    ' labeled and marked again by each of its elements.
                    str1 = LTrim(Str(kp))
                    xss = xs - 1
                    yss = ys
                    gr.DrawString(str1, fontb1, Brushes.White, xss, yss)
                    xss = xs + 1
                    gr.DrawString(str1, fontb1, Brushes.White, xss, yss)
                    xss = xs
                    yss = ys - 1
                    gr.DrawString(str1, fontb1, Brushes.White, xss, yss)
                    yss = ys + 1
                    gr.DrawString(str1, fontb1, Brushes.White, xss, yss)
                    gr.DrawString(str1, fontb1, myBrush1, xs, ys)
                End If

                ' ******* 支持点、荷重点の表示 *******
                If KdispBound > 0 Then
                    ' Restrained node: green circle of radius 4.
                    If KpointBound(kp) = 1 Then
                        r = 4.0
                        rr = 2 * r
                        gr.DrawEllipse(Pens.Green, xs - r, ys - r, rr, rr)
                    End If
                End If
                If KdispLoad > 0 Then
                    ' AndAlso matters here: KpointLoad is allocated only when Nforce or Nspring is
                    ' above 0, so the index is read only after that check.
                    If (Nforce > 0 Or Nspring > 0) AndAlso KpointLoad(kp) > 0 Then
                        r = 6.0
                        rr = 2 * r
                        gr.DrawEllipse(Pens.Red, xs - r, ys - r, rr, rr)
                    End If
                End If

                ' バネ支持点の表示
                If KdispSpring > 0 Then
                    ' Spring node: two blue circles of radius 4 and 8, then a line to the node in
                    ' the first KPspring record whose first entry matches; a second entry of 0 or
                    ' less draws no line.
                    If KpointBound(kp) = 2 Then
                        r = 4.0
                        rr = 2 * r
                        gr.DrawEllipse(Pens.Blue, xs - r, ys - r, rr, rr)
                        r = 8.0
                        rr = 2 * r
                        gr.DrawEllipse(Pens.Blue, xs - r, ys - r, rr, rr)
                        For k = 1 To Nspring
                            If KPspring(k, 1) = kp Then
                                If KPspring(k, 2) <= 0 Then Exit For
                                k2 = KPspring(k, 2)
                                xss = Xscreen(k2)
                                yss = Yscreen(k2)
                                XYCalc(xss, yss)
                                pt1.X = xss
                                pt1.Y = yss

                                ' ばねの描画
                                pt2.X = xs
                                pt2.Y = ys
                                gr.DrawLine(Pens.Blue, pt1, pt2)
                                ' r is still 8 here, so the far end gets the same pair of circles,
                                ' radius 8 and then 4.
                                gr.DrawEllipse(Pens.Blue, xss - r, yss - r, rr, rr)
                                r = 4.0
                                rr = 2 * r
                                gr.DrawEllipse(Pens.Blue, xss - r, yss - r, rr, rr)
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next

            ' 要素の表示
            If MultiColor > 0 Then
                ' Per-material pen color when MultiColor is on; otherwise every element keeps the
                ' black pen.
                ColorSet(NumMat(ke), mycol1)
                mypen1.Color = mycol1
            End If
            gr.DrawLine(mypen1, x(1), y(1), x(2), y(2))

            ' はりの場合の端部バネの表示
            If Ntype = 3 Then
                ' For Ntype 3, KindElem 1 marks both ends, 3 only the first and 4 only the second,
                ' with a cyan circle placed 5% along the element from that end.
                If KindElem(ke) = 1 Or KindElem(ke) = 3 Then
                    xs = 0.95 * x(1) + 0.05 * x(2)
                    ys = 0.95 * y(1) + 0.05 * y(2)
                    r = 4.0
                    rr = 2 * r
                    gr.DrawEllipse(Pens.Cyan, xs - r, ys - r, rr, rr)
                End If
                If KindElem(ke) = 1 Or KindElem(ke) = 4 Then
                    xs = 0.05 * x(1) + 0.95 * x(2)
                    ys = 0.05 * y(1) + 0.95 * y(2)
                    r = 4.0
                    rr = 2 * r
                    gr.DrawEllipse(Pens.Cyan, xs - r, ys - r, rr, rr)
                End If
            End If

            ' 節点順による要素端部の表示
            If KdispEP1 > 0 Then
                ' A salmon dot 10% along from the first node shows the element's node order.
                xs = 0.9 * x(1) + 0.1 * x(2)
                ys = 0.9 * y(1) + 0.1 * y(2)
                r = 3.0
                rr = 2 * r
                gr.DrawEllipse(Pens.LightSalmon, xs - r, ys - r, rr, rr)
            End If

            ' 荷重状態の表示
            If KdispLoad > 0 And Nsurf > 0 Then
                ' An element with a surface load is drawn over with the 4-pixel red pen.
                If KelemLoad(ke) > 0 Then
                    mypen2.Color = Color.FromArgb(255, 0, 0)
                    gr.DrawLine(mypen2, x(1), y(1), x(2), y(2))
                End If
            End If

            ' 要素番号の表示
            If charb(2) > 0 Then
                ' The element number sits one third of the way along from the first node and the
                ' material number at two thirds, so the two labels do not overlap.
                xs = 0.67 * x(1) + 0.33 * x(2)
                ys = 0.67 * y(1) + 0.33 * y(2)
                str1 = LTrim(Str(ke))
                xss = xs - 1
                yss = ys
                gr.DrawString(str1, fontb2, Brushes.White, xss, yss)
                xss = xs + 1
                gr.DrawString(str1, fontb2, Brushes.White, xss, yss)
                xss = xs
                yss = ys - 1
                gr.DrawString(str1, fontb2, Brushes.White, xss, yss)
                yss = ys + 1
                gr.DrawString(str1, fontb2, Brushes.White, xss, yss)
                gr.DrawString(str1, fontb2, myBrush1, xs, ys)
            End If

            ' 材料番号の表示
            If charb(3) > 0 Then
                xs = 0.33 * x(1) + 0.67 * x(2)
                ys = 0.33 * y(1) + 0.67 * y(2)
                str1 = LTrim(Str(NumMat(ke)))
                xss = xs - 1
                yss = ys
                gr.DrawString(str1, fontb2, Brushes.White, xss, yss)
                xss = xs + 1
                gr.DrawString(str1, fontb2, Brushes.White, xss, yss)
                xss = xs
                yss = ys - 1
                gr.DrawString(str1, fontb2, Brushes.White, xss, yss)
                yss = ys + 1
                gr.DrawString(str1, fontb2, Brushes.White, xss, yss)
                gr.DrawString(str1, fontb2, myBrush2, xs, ys)
            End If
        Next
        ' The fonts, brushes and pens are created on every call and released here.
        fontb1.Dispose()
        fontb2.Dispose()
        titfont.Dispose()
        myBrush1.Dispose()
        myBrush2.Dispose()
        mypen1.Dispose()
        mypen2.Dispose()

    End Sub

    ' 構造図の再描画実行　イメージ
    Private Sub ReDrawExe()

        Dim wizem, hizem As Integer

        ' Draws the model into the bitmap again, then paints it onto the control at the current
        ' DrawRatio, Xmove and Ymove, so unlike InitDrawExe the pan and zoom survive the redraw.
        Dim gr0 As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr0.Clear(Color.White)
        DrawExecute(gr0)
        gr0.Dispose()

        Dim gr As Graphics = PictureBox1.CreateGraphics
        ' The scaled size is converted to whole pixels for DrawImage.
        wizem = DrawRatio * PicImage.Width
        hizem = DrawRatio * PicImage.Height
        gr.Clear(Color.White)
        gr.DrawImage(PicImage, Xmove, Ymove, wizem, hizem)
        gr.Dispose()
        Application.DoEvents()

    End Sub

    ' パラメータの表示　全項目
    Private Sub TextDispAll()

        ' ******* パラメータの表示 ******
        TextBox1.Text = LTrim(Str(DistFactor))
        ' Str puts a leading space before non-negative numbers, so LTrim removes it.
        TextBox2.Text = LTrim(Str(HFactor))
        TextBox5.Text = LTrim(Str(KnumSize))

    End Sub

    ' パラメータの入力　全項目
    Private Sub TextInputAll()

        Dim k As Integer
        Dim x2 As Single
        Dim x1(2) As Single

        ' ******* パラメータの入力 ******
        If InitFlag > 0 Then
            ' The previous factors are kept only after the first draw, so the initial read never
            ' counts as a change.
            x1(1) = DistFactor
            x1(2) = HFactor
        End If

        ' Val returns 0 for text that does not start with a number.
        DistFactor = Val(TextBox1.Text)
        HFactor = Val(TextBox2.Text)
        KnumSize = Val(TextBox5.Text)

        ' 再計算の要否の判定
        If InitFlag > 0 Then
            For k = 1 To 2
                Select Case k
                    Case 1
                        x2 = DistFactor
                    Case 2
                        x2 = HFactor
                End Select
                ' A change in either factor requests a full recalculation; KnumSize is not
                ' compared because labels are drawn on every pass anyway.
                If x2 <> x1(k) Then
                    KparamChange = 1
                    Exit Sub
                End If
            Next
        End If

    End Sub

    ' イベント関数  ######################

    ' ★説明ボタン
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles Button9.Click

        ' Opens a new, non-modal MouseShift window on each click.
        Dim mouse1 As MouseShift = New MouseShift
        mouse1.Show()

    End Sub

    ' ★[ Activated イベント ]
    Private Sub Bars3VRDraw_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Me.Activated

        ' Redraws on activation only when KmouseDchange is nonzero again, since DrawExecute clears
        ' it after rebuilding the flags.
        If KmouseDchange > 0 Then
            ReDrawExe()
        End If

    End Sub

    ' ★[ Key Down イベント ]
    Private Sub Bars3VRDraw_KeyDown(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Holding Shift switches the left drag from a zoom frame to rotation; KeyUp clears the
        ' mode.
        If (e.Modifiers And Keys.Shift) = Keys.Shift Then
            KeyShift = 1
        End If

    End Sub

    ' ★[ Key Press イベント ]
    Private Sub Bars3VRDraw_KeyPress(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        ' Escape drops the right-click highlight and redraws at the current pan and zoom.
        If e.KeyChar = Chr(Keys.Escape) And KmouseElem > 0 Then
            KmouseElem = 0
            ReDrawExe()
        End If

    End Sub

    ' ★[ Key Up イベント ]
    Private Sub Bars3VRDraw_KeyUp(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        KeyShift = 0

    End Sub

    ' ★[ Load イベント ]
    Private Sub Bars3VRDraw_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load

        ' Xmouse(1..2) and Ymouse(1..2) hold the two corners of a drag.
        ReDim Xmouse(2)
        ReDim Ymouse(2)

        ' Kscreen 0 fills the working area and leaves 208 by 152 pixels of client area for the
        ' controls; otherwise the window is a fixed 824 by 643 with a 600 by 450 picture.
        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 208, Me.ClientSize.Height - 152)
        Else
            Me.SetDesktopBounds(0, 0, 824, 643)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If
        Label1.Text = Title

        ' An unset DistFactor means the first open, so both factors get their defaults of 3 and 2,
        ' the same values Button5 restores.
        If DistFactor = 0.0 Then
            DistFactor = 3.0
            HFactor = 2.0
        End If
        ' Label14 is shown only for Ntype 3, the only case in which PictDraw draws the cyan
        ' end-spring markers.
        If Ntype = 3 Then
            Label14.Visible = True
        Else
            Label14.Visible = False
        End If

        ' ******* パラメータの表示 ******
        ParamDisp()

        ' 変数初期化
        ReDim KdrawStore(8, Nelem)
        ' With Nstore 0 and KindRot 0, the first draw fills history slot 0.
        Nstore = 0
        ' Forces the flag arrays to be built, and InitFlag 0 with KparamChange 1 forces
        ' re-centering and a full projection.
        KmouseDchange = 1
        KmouseElem = 0
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30.0

        ' The margins and the bitmap both take the picture box size set above, so they must come
        ' after it.
        DrawAreaSet()
        PicImage = New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()

    End Sub

    ' ★[ ResizeEnd イベント ]
    Private Sub Bars3VRDraw_ResizeEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Me.ResizeEnd

        ' Runs only after the first draw; it keeps the window at least 824 by 643 and rebuilds the
        ' bitmap at the new picture size.
        If InitFlag > 0 Then
            If Me.Width < 824 Then Me.Width = 824
            If Me.Height < 643 Then Me.Height = 643
            PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 208, Me.ClientSize.Height - 152)
            InitFlag = 2
            KparamChange = 1
            ' Nstore is not incremented, so the history push inside DrawExecute overwrites the
            ' current slot instead of adding one.
            PicImage.Dispose()
            PicImage = New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
            DrawAreaSet()
            gr.Clear(Color.White)
            DrawExecute(gr)
            DrawRatio = 1.0
            Xmove = 0.0
            Ymove = 0.0
            gr.Dispose()
        End If

    End Sub

    ' ★[ Click イベント ]
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' 印刷実行
        PrintDocument1.Print()
        ' Print raises PrintPage, which prints the current bitmap.
        Application.DoEvents()

    End Sub

    ' ★[ Click イベント ]
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' 中止
        Me.Close()

    End Sub

    ' ★[ Click イベント ]
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' 全要素の描画
        KE1 = 1
        ' Restores every element and starts a new history slot, with re-centering and the
        ' 30-degree starting turn.
        KE2 = Nelem
        Dim k As Integer
        For k = 1 To Nelem
            KdrawElem(k) = 1
        Next
        Nstore = Nstore + 1
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 0
        KparamChange = 1
        ZRotate = 30.0
        InitDrawExe()

    End Sub

    ' ★[ Click イベント ]
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        ' Redraws without re-centering or turning (InitFlag 2, ZRotate 0) and records the view in
        ' a new history slot.
        InitFlag = 2
        ZRotate = 0
        Nstore = Nstore + 1
        KmouseDrag = 0
        InitDrawExe()

    End Sub

    ' ★[ Click イベント ]
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        ' Resets the factors, label size and check boxes without drawing; KparamChange is set only
        ' when a factor really changed, so the next draw knows whether to recalculate.
        Dim x1 As Single
        x1 = DistFactor
        DistFactor = 3.0
        If x1 <> DistFactor Then KparamChange = 1
        x1 = HFactor
        HFactor = 2.0
        If x1 <> HFactor Then KparamChange = 1
        KnumSize = 8
        CheckBox1.Checked = False
        CheckBox2.Checked = False
        CheckBox3.Checked = False
        CheckBox4.Checked = False
        CheckBox5.Checked = False
        CheckBox6.Checked = False
        CheckBox7.Checked = False
        TextDispAll()

    End Sub

    ' ★[ Click イベント ]
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        Dim k, mai As Integer
        ' Steps back one history slot; nothing happens when already at slot 0.
        If Nstore <= 0 Then Exit Sub
        Kbackward = -1
        ' The drag flag of the view being left decides how the older one is rebuilt: after a zoom
        ' (flag 1) the model is re-centered with the 30-degree turn, otherwise the current
        ' orientation is kept.
        mai = KMDragStore(Nstore)
        Nstore = Nstore - 1
        KE1 = KE1Store(Nstore)
        KE2 = KE2Store(Nstore)
        KdispEP1 = KdispEP1Store(Nstore)
        KdispENum = KdispEStore(Nstore)
        KdispPNum = KdispPStore(Nstore)
        KdispMNum = KdispMStore(Nstore)
        KmouseElem = KmouseEStore(Nstore)
        KnumSize = KsizeStore(Nstore)
        DistFactor = DistFStore(Nstore)
        HFactor = HFactStore(Nstore)
        KdispBound = KdispBStore(Nstore)
        KdispLoad = KdispLStore(Nstore)
        KdispSpring = KdispSpStore(Nstore)
        ParamDisp()
        ' Only elements in the restored KE1..KE2 range get their stored draw flags back.
        For k = KE1 To KE2
            KdrawElem(k) = KdrawStore(Nstore, k)
        Next
        KmouseDrag = 0
        KindRot = 0
        If mai > 0 Then
            InitFlag = 0
            ZRotate = 30.0
        Else
            InitFlag = 2
            ZRotate = 0
        End If
        KparamChange = 1
        InitDrawExe()
        ' Allows history pushes again once the replayed view has been drawn.
        Kbackward = 0

    End Sub

    ' ★[ Click イベント ]
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If

        ' OptFileOut is called after the toggle, so it sees the new Kscreen value.
        OptFileOut()

        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 208, Me.ClientSize.Height - 152)
        Else
            Me.SetDesktopBounds(0, 0, 824, 643)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If

        InitFlag = 2
        KmouseDrag = 0
        ' KindRot 1 keeps the layout change out of the history; the bitmap is rebuilt because the
        ' picture size changes.
        KindRot = 1
        KparamChange = 1
        ZRotate = 0.0
        DrawAreaSet()
        PicImage.Dispose()
        PicImage = New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()

    End Sub

    ' ★[ Click イベント ]
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        ' Re-centers the current element range with the 30-degree turn, without adding a history
        ' entry.
        ZRotate = 30.0
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        InitDrawExe()

    End Sub

    ' PictureBox1のMouseDownイベント
    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown

        Dim ks0, kx0 As Integer
        Dim xb, yb, xt, yt As Single

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' With Shift, both corners start at the press point and only the second one moves,
                ' giving the rotation stroke; without Shift, the press point Xms, Yms anchors a
                ' zoom frame.
                If KeyShift > 0 Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And _
                        e.Y < PictureBox1.Height Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(1) = Xmb
                        Ymouse(1) = Ymb
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                    End If
                Else
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And _
                        e.Y < PictureBox1.Height Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(1) = Xmb
                        Ymouse(1) = Ymb
                        Xms = Xmb
                        Yms = Ymb
                        KmouseDrag = 1
                    End If
                End If
            Case Windows.Forms.MouseButtons.Middle
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And _
                        e.Y < PictureBox1.Height Then
                    Xm0 = e.X
                    Ym0 = e.Y
                    ' A release without a move past the dead zone then pans by nothing.
                    Xm1 = e.X
                    Ym1 = e.Y
                End If
            Case Windows.Forms.MouseButtons.Right
                ' Undoes pan and zoom to get a bitmap pixel: e.X 300 with Xmove 100 and DrawRatio
                ' 2 gives 100, which MouseCalc2 then maps to model units.
                xb = (e.X - Xmove) / DrawRatio
                yb = (e.Y - Ymove) / DrawRatio
                MouseCalc2(xb, xt, yb, yt)
                MouseElemSearch(KE1, KE2, kx0, xt, yt)
                ks0 = kx0
                ' A hit highlights the element through KmouseElem and takes a new history slot.
                If ks0 <> 0 Then
                    KmouseElem = ks0
                    Nstore = Nstore + 1
                    ReDrawExe()
                End If
        End Select

    End Sub

    ' PictureBox1のMouseEnterイベント
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            PictureBox1.MouseEnter

        ' The wheel event goes to the control with focus, so giving PictureBox1 focus on entry
        ' lets wheel zoom work without a click.
        PictureBox1.Select()

    End Sub

    ' PictureBox1のMouseMoveイベント
    Private Sub PictureBox1_MouseMove(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove

        Dim xmx As Integer
        Dim x0, x1, y0, y1, xa, ya As Single

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then
                ' A Shift-drag only updates the second corner; MouseUp reads the whole stroke.
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And _
                            e.Y < PictureBox1.Height Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                    End If
                End If
            Else
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And _
                            e.Y < PictureBox1.Height Then
                        ' Erases the previously drawn frame before drawing the new one, then
                        ' KmouseDrag 2 marks that a frame is on screen.
                        If KmouseDrag > 1 Then
                            DrawFocusRect2()
                            KmouseDrag = 1
                        End If
                        Xmb = e.X
                        Ymb = e.Y
                        ' The frame runs from the press point to the cursor, and Xmouse(1) and
                        ' Ymouse(1) are kept as the smaller corner.
                        Xmouse(1) = Xms
                        Ymouse(1) = Yms
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                        If Xmouse(1) > Xmouse(2) Then
                            xmx = Xmouse(1)
                            Xmouse(1) = Xmouse(2)
                            Xmouse(2) = xmx
                        End If
                        If Ymouse(1) > Ymouse(2) Then
                            xmx = Ymouse(1)
                            Ymouse(1) = Ymouse(2)
                            Ymouse(2) = xmx
                        End If
                        XYfocus.X = Xmouse(1)
                        XYfocus.Y = Ymouse(1)
                        XYfocus.Width = Xmouse(2) - Xmouse(1)
                        XYfocus.Height = Ymouse(2) - Ymouse(1)
                        DrawFocusRect2()
                        KmouseDrag = 2
                    End If
                End If
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            ' The pan starts only after the pointer has moved more than 5 pixels from the press
            ' point, and repaints only when it moves more than 5 pixels from the last painted
            ' position.
            xmx = 5
            If Math.Abs(e.X - Xm0) > xmx Or Math.Abs(e.Y - Ym0) > xmx Then
                If Math.Abs(e.X - Xm1) > xmx Or Math.Abs(e.Y - Ym1) > xmx Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And _
                            e.Y < PictureBox1.Height Then
                        Xm1 = e.X
                        Ym1 = e.Y

                        ' This is a preview only: Xmove keeps its value until MouseUp adds the
                        ' delta. With Xmove 10, a press at 100 and the pointer at 130, the bitmap
                        ' is drawn at 40.
                        x0 = Xmove + Xm1 - Xm0
                        y0 = Ymove + Ym1 - Ym0

                        Dim gr As Graphics = PictureBox1.CreateGraphics
                        Dim wizem As Integer = DrawRatio * PicImage.Width
                        Dim hizem As Integer = DrawRatio * PicImage.Height
                        gr.Clear(Color.White)
                        gr.DrawImage(PicImage, x0, y0, wizem, hizem)
                        gr.Dispose()
                    End If
                End If
            End If
        End If

    End Sub

    ' PictureBox1のMouseUpイベント
    Private Sub PictureBox1_MouseUp(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp

        Dim kx2, k1, k2, kdy, kdz, krot As Integer
        Dim k, mai As Integer
        Dim m As Integer
        Dim xm1, ym1, xm2, ym2 As Single
        Dim xb, yb, xt, yt, xmx As Single
        Dim rote As Single
        Dim cmatx(4, 4) As Single

        Dim gr As Graphics = PictureBox1.CreateGraphics

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then
                KindRot = 1
                InitFlag = 2
                ' The stroke must be longer than 50 pixels along one axis, or the release does
                ' nothing.
                kdy = Xmouse(2) - Xmouse(1)
                kdz = Ymouse(2) - Ymouse(1)
                If Math.Abs(kdy) > 50 Or Math.Abs(kdz) > 50 Then
                    ' Bands covering the outer 20% of the picture choose the kind of rotation.
                    xb = 0.2 * PictureBox1.Width
                    xt = 0.8 * PictureBox1.Width
                    yb = 0.2 * PictureBox1.Height
                    yt = 0.8 * PictureBox1.Height
                    ' A stroke entirely within the top or bottom band turns the model about z by
                    ' 3*kdy/50, so a 100-pixel horizontal stroke gives rote 6.
                    If (Ymouse(1) < yb And Ymouse(2) < yb) Or (Ymouse(1) > yt And Ymouse(2) > yt) Then

                        ' z軸回りの回転角度の計算　(100ピクセル=60度)
                        rote = 3.0 * kdy / 50.0
                        TmatrixCalD(0.0, 0.0, rote, TransMat)
                        ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                    ElseIf (Xmouse(1) < xb And Xmouse(2) < xb) Or (Xmouse(1) > xt And Xmouse(2) > xt) Then

                        ' 視線の仰角の計算　(100ピクセル=60度)
                        rote = 3.0 * kdz / 50.0
                        ' A stroke entirely within the left or right band changes the view
                        ' elevation by 3*kdz/50 from the vertical stroke length.
                        TmatrixCalD(rote, 0.0, 0.0, TransMat)
                        ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                    Else

                        ' マウス初点と終点の象限番号
                        xmx = Xmouse(1) + Xmouse(2)
                        ' Otherwise the midpoint of the stroke picks the quadrant: 1 upper right,
                        ' 2 upper left, 3 lower left, 4 lower right, and RotateCalc turns it into
                        ' an angle.
                        If Ymouse(1) + Ymouse(2) < PictureBox1.Height Then
                            If xmx < PictureBox1.Width Then
                                krot = 2
                            Else
                                krot = 1
                            End If
                        Else
                            If xmx < PictureBox1.Width Then
                                krot = 3
                            Else
                                krot = 4
                            End If
                        End If

                        ' 4象限での回転量
                        RotateCalc(krot, rote)

                        ' x回転量、z回転量
                        If krot > 0 Then
                            ' 視線の仰角の変化量
                            EyeAngle = Math.Atan(Eyeh / Rlenmodel) * 180.0 / Pai
                            ' Math.Atan returns radians, scaled here by 180 / Pai; the spin is
                            ' wrapped between tilts of 90-EyeAngle and EyeAngle-90 so it acts in a
                            ' frame tilted to the eye's elevation.
                            TmatrixCalE(90.0 - EyeAngle, 0.0, 0.0, TransMat)
                            TmatrixCalD(0.0, 0.0, rote, cmatx)
                            TmatMulti(TransMat, cmatx)
                            TmatrixCalE(EyeAngle - 90.0, 0.0, 0.0, TransMat)
                            TmatMulti(cmatx, TransMat)
                            ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        End If

                    End If

                    ' 再描画
                    KparamChange = 2
                    ' KparamChange 2 reprojects without resetting Eyeh, and KindRot 1 keeps
                    ' rotations out of the history; InitDrawExe also resets pan and zoom.
                    InitDrawExe()
                    ' Moves the stroke start to its end so the next stroke starts fresh.
                    Xmouse(1) = Xmouse(2)
                    Ymouse(1) = Ymouse(2)
                End If
            Else
                mai = 0
                KindRot = 0
                DrawFocusRect(gr)
                xm1 = Xmouse(1)
                ym1 = Ymouse(1)
                xm2 = Xmouse(2)
                ym2 = Ymouse(2)

                ' On Yes the frame corners are converted from control pixels to bitmap pixels, and
                ' ElemSearch narrows KE1..KE2 and KdrawElem to the framed elements.
                kdy = MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大")
                If kdy = MsgBoxResult.Yes Then

                    Xmouse(1) = (xm1 - Xmove) / DrawRatio
                    Ymouse(1) = (ym1 - Ymove) / DrawRatio
                    Xmouse(2) = (xm2 - Xmove) / DrawRatio
                    Ymouse(2) = (ym2 - Ymove) / DrawRatio
                    MouseCalc()
                    k1 = KE1
                    k2 = KE2
                    ' Saves the draw flags so they can be restored when the frame holds no
                    ' element, which ElemSearch signals with KE1 below 1.
                    Dim kdrawb(Nelem) As Integer
                    For k = k1 To k2
                        kdrawb(k) = KdrawElem(k)
                    Next

                    ' 描画する要素の探索　領域全体を指定
                    ElemSearch(KE1, KE2, Xscreen, Yscreen)

                    If KE1 < 1 Then
                        MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
                        KE1 = k1
                        KE2 = k2
                        For k = k1 To k2
                            KdrawElem(k) = kdrawb(k)
                        Next
                    Else
                        mai = 1
                    End If
                End If
                ' Answering No, or finding nothing, redraws at the current pan and zoom; a
                ' successful zoom takes a new history slot and a fresh bitmap.
                If mai = 0 Then
                    ReDrawExe()
                Else
                    ' KmouseDrag 1 during the draw keeps the model's orientation and is stored in
                    ' KMDragStore, which tells Button6 that the view came from a zoom.
                    Nstore = Nstore + 1
                    KmouseDrag = 1
                    InitFlag = 0
                    KparamChange = 1
                    PicImage.Dispose()
                    PicImage = New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)
                    InitDrawExe()
                End If
                KmouseDrag = 0
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            KindRot = 0
            ' Commits the pan previewed in MouseMove; if the pointer never left the dead zone, Xm1
            ' still equals Xm0 from the press and the offset does not change.
            Xmove = Xmove + Me.Xm1 - Xm0
            Ymove = Ymove + Me.Ym1 - Ym0
        End If
        gr.Dispose()

    End Sub

    ' PictureBox1のMouseWheelイベント
    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel

        Dim z As Single
        Dim xmz, ymz As Integer
        Dim wizem, hizem As Integer

        If e.Delta <> 0 Then
            ' Zooms about the cursor: the bitmap point under the pointer stays fixed. e.X 200 at
            ' Xmove 0 and ratio 1 gives xmz 200, and a step of 1.1 gives Xmove 200 - 220 = -20,
            ' which maps pixel 200 back to 200.
            xmz = e.X - Xmove
            ymz = e.Y - Ymove
            Dim gr As Graphics = PictureBox1.CreateGraphics
            If e.Delta > 0 Then
                z = 1.1
            Else
                z = 0.9
            End If
            ' One step up multiplies by 1.1 and one step down by 0.9, so an up-down pair leaves
            ' 0.99 of the former scale.
            DrawRatio = z * DrawRatio
            Xmove = e.X - z * xmz
            Ymove = e.Y - z * ymz
            wizem = DrawRatio * PicImage.Width
            hizem = DrawRatio * PicImage.Height
            gr.Clear(Color.White)
            gr.DrawImage(PicImage, Xmove, Ymove, wizem, hizem)
            gr.Dispose()

        End If

    End Sub

    'IMAGEの印刷ボタン　イベントルーチン
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Prints the title and both factors, then the unzoomed bitmap stretched to 600 by 450 at
        ' (20, 80), whatever the on-screen pan and zoom.
        Dim gr As Graphics = e.Graphics
        Dim str1 As String

        ' 表題印刷
        Dim titfont1 As Font = New Font("ＭＳ ゴシック", 12)
        Dim titfont2 As Font = New Font("ＭＳ ゴシック", 10)
        Dim myBrush As Brush = New SolidBrush(Color.Black)

        gr.DrawString(Title, titfont1, myBrush, 20, 20)

        str1 = "    視点とモデルの距離倍率＝"
        str1 = str1 + Str(DistFactor)
        gr.DrawString(str1, titfont2, myBrush, 20, 40)
        str1 = "    視点の高さ倍率＝"
        str1 = str1 + Str(HFactor)
        gr.DrawString(str1, titfont2, myBrush, 20, 60)

        ' 構造図の印刷
        gr.DrawImage(PictureBox1.Image, 20, 80, 600, 450)
        titfont1.Dispose()
        titfont2.Dispose()
        myBrush.Dispose()

    End Sub

End Class
