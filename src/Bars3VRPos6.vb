''' <summary>
''' Displays a model of two-node elements in perspective on a Windows Forms picture box, drawing the
''' first coordinate set (Xdata, Ydata, Zdata) in black and the second set (Xnew, Ynew, Znew) in
''' blue, with optional node and element numbers. Each draw runs through DrawExecute into the
''' off-screen bitmap PicImage, which is then shown at zoom DrawRatio and offset Xmove, Ymove. Wheel
''' and middle-button drags change only that view. Left-drag zoom, Shift+left-drag rotation,
''' right-click node picking and the buttons change shared state and redraw. The flags InitFlag,
''' KmouseDrag and KparamChange tell DrawExecute how much to rebuild, so they must be set before
''' InitDrawExe or ReDrawExe is called. Up to nine view states are kept in the parallel *Store
''' arrays (slots 0 to 8) for the undo button.
''' </summary>
Public Class Bars3VRPos6
    Private PicImage As Bitmap
    Private Lab5Buf, Lab6Buf As String
    ''' <summary>
    ''' InitFlag 0 makes DrawExecute rebuild the model from the data, and InitDrawExe sets it to 2
    ''' afterwards so later draws keep the current model. A value above 0 also turns on change
    ''' detection in TextInputAll and resize handling. Kbackward is -1 only while an undo is
    ''' drawing, which keeps that draw out of the history.
    ''' </summary>
    Private InitFlag, Kbackward, KdispENum, KdispPNum As Integer
    ''' <summary>
    ''' KeyShift is 1 while Shift is held. KindRot 1 keeps the next draw out of the history.
    ''' KmouseDrag is 0 when idle, 1 during or right after a zoom drag, and 2 while a dashed frame
    ''' is on screen. KparamChange 1 recomputes the projection and eye height, 2 recomputes the
    ''' projection but keeps the eye height.
    ''' </summary>
    Private KeyShift, KindRot, KmouseDrag, KparamChange As Integer
    ''' <summary>
    ''' Kstruct above 0 adds the black drawing. Nstore is the index of the newest history slot.
    ''' </summary>
    Private Kstruct, LineWidth, Nstore As Integer
    ''' <summary>
    ''' DrawRatio scales PicImage onto the picture box. Xm0/Ym0 is the middle-button press point and
    ''' Xm1/Ym1 the last pan point accepted. Xmb/Ymb is the last accepted left-button position.
    ''' </summary>
    Private DrawRatio, Xm0, Ym0, Xm1, Ym1, Xmb, Ymb As Single
    ' The press point of a zoom drag, the fixed corner of its frame.
    Private Xms, Yms As Single
    ''' <summary>
    ''' Screen offset of the bitmap's top-left corner inside PictureBox1, in picture-box pixels.
    ''' </summary>
    Private Xmove, Ymove As Single
    Private XYfocus As Rectangle
    ''' <summary>
    ''' History slots indexed 0 to 8. KdrawStore is sized (8, Nelem) in Load and holds one drawing
    ''' flag per element for each slot.
    ''' </summary>
    Private KdispEStore(8), KdispPStore(8), KdrawStore(,) As Integer
    Private KE1Store(8), KE2Store(8), KMDragStore(8) As Integer
    Private KsizeStore(8), LineWStore(8) As Integer
    Private DistFStore(8), HFactStore(8) As Single

    ''' <summary>
    ''' Builds the bounding box of both end nodes of every element from k1 to k2 whose KdrawElem is
    ''' positive, over both coordinate sets. The box goes into AxisMin and AxisMax, and rlenmaxb
    ''' returns its longest side. For example, x from -2 to 3, y from 0 to 1 and z from 0 to 4 give
    ''' extents 5, 1 and 4, so rlenmaxb is 5. If no element in the range is drawn, the old AxisMin
    ''' and AxisMax are left as they were.
    ''' </summary>
    Private Sub AxisDoubleCheck(ByVal k1 As Integer, ByVal k2 As Integer, ByRef rlenmaxb As Single)
        Dim i, j, nc, ke, kstart As Integer
        Dim value As Single
        kstart = 0
        For nc = k1 To k2
            If (KdrawElem(nc) > 0) Then
                For j = 1 To 2
                    ke = NNelem(nc, j)
                    ' The first node met seeds both min and max, so later comparisons have a base
                    ' to compare against. The ElseIf is enough because min never exceeds max.
                    If (kstart = 0) Then
                        kstart = 1
                        AxisMin(1) = Xdata(ke)
                        AxisMin(2) = Ydata(ke)
                        AxisMin(3) = Zdata(ke)
                        For i = 1 To 3
                            AxisMax(i) = AxisMin(i)
                        Next i
                    Else
                        For i = 1 To 3
                            Select Case i
                                Case 1
                                    value = Xdata(ke)
                                Case 2
                                    value = Ydata(ke)
                                Case Else
                                    value = Zdata(ke)
                            End Select
                            If (value < AxisMin(i)) Then
                                AxisMin(i) = value
                            ElseIf (value > AxisMax(i)) Then
                                AxisMax(i) = value
                            End If
                        Next i
                    End If
                    ' The second coordinate set of the same node is always folded in, even for the
                    ' seeding node, so the box covers both drawings.
                    For i = 1 To 3
                        Select Case i
                            Case 1
                                value = Xnew(ke)
                            Case 2
                                value = Ynew(ke)
                            Case Else
                                value = Znew(ke)
                        End Select
                        If (value < AxisMin(i)) Then
                            AxisMin(i) = value
                        ElseIf (value > AxisMax(i)) Then
                            AxisMax(i) = value
                        End If
                    Next i
                Next j
            End If
        Next nc
        rlenmaxb = AxisMax(1) - AxisMin(1)
        For i = 2 To 3
            value = AxisMax(i) - AxisMin(i)
            If (value > rlenmaxb) Then rlenmaxb = value
        Next i
    End Sub
    ''' <summary>
    ''' Copies the second model set into view coordinates with y and z swapped. The model's y axis
    ''' becomes depth, pushed back by rlenb; DrawExecute passes Rlenmodel here.
    ''' </summary>
    Private Sub CoordiChange2(ByVal rlenb As Single)
        Dim i As Integer
        For i = 1 To Npoint
            Xview2(i) = Xmodel2(i)
            Yview2(i) = Zmodel2(i)
            Zview2(i) = Ymodel2(i) + rlenb
        Next i
    End Sub
    ''' <summary>
    ''' Draws the second set in blue, element by element in the order held in KEorder(1..NEdraw).
    ''' Node and element numbers are drawn when their flags are set. Each number is first drawn four
    ''' times in white, shifted one pixel left, right, up and down, then once in black on top, so it
    ''' stays readable over lines.
    ''' </summary>
    Private Sub DispDraw(ByRef gr As Graphics)
        Dim NED(3) As Integer
        Dim strA As String
        Dim i, j, ke, k, ke1Draw, ke2Draw As Integer
        Dim x1, x2, xb, y1, y2, yb, rlenb As Single
        Dim XElem(2), YElem(2) As Single
        If (KnumSize < 1) Then KnumSize = 8
        ' Element numbers use a bold font 1.2 times the node-number size; for example, 8 gives
        ' CInt(10.1) = 10.
        KnumSb = CInt(KnumSize * 1.2 + 0.5)
        Dim font1 As New Font("ＭＳ ゴシック", KnumSize)
        Dim font2 As New Font("ＭＳ ゴシック", KnumSb, FontStyle.Bold)
        Dim Pn1 As New Pen(Color.Blue)
        Pn1.Width = LineWidth
        For k = 1 To NEdraw
            ke = KEorder(k)
            For j = 1 To 2
                ke1Draw = NNelem(ke, j)
                x1 = Xscreen2(ke1Draw) : y1 = Yscreen2(ke1Draw)
                ' The values left in x1 and y1 after XYCalc are the pixel positions used for
                ' drawing.
                XYCalc(x1, y1)
                XElem(j) = x1 : YElem(j) = y1
                If (KdispPNum > 0) Then
                    strA = LTrim(Str(ke1Draw))
                    xb = x1 - 1 : yb = y1
                    gr.DrawString(strA, font1, Brushes.White, xb, yb)
                    xb = x1 + 1 : gr.DrawString(strA, font1, Brushes.White, xb, yb)
                    xb = x1 : yb = y1 - 1
                    gr.DrawString(strA, font1, Brushes.White, xb, yb)
                    yb = y1 + 1 : gr.DrawString(strA, font1, Brushes.White, xb, yb)
                    gr.DrawString(strA, font1, Brushes.Black, x1, y1)
                End If
            Next j

            gr.DrawLine(Pn1, XElem(1), YElem(1), XElem(2), YElem(2))
            If (KdispENum > 0) Then
                ' Midpoint of the drawn segment. x2 holds the midpoint's y here, not a second x.
                x1 = 0.5 * (XElem(1) + XElem(2)) : x2 = 0.5 * (YElem(1) + YElem(2))
                strA = LTrim(Str(ke))
                xb = x1 - 1 : yb = x2
                gr.DrawString(strA, font2, Brushes.White, xb, yb)
                xb = x1 + 1 : gr.DrawString(strA, font2, Brushes.White, xb, yb)
                xb = x1 : yb = x2 - 1
                gr.DrawString(strA, font2, Brushes.White, xb, yb)
                yb = x2 + 1 : gr.DrawString(strA, font2, Brushes.White, xb, yb)
                gr.DrawString(strA, font2, Brushes.Black, x1, x2)
            End If
        Next k
        Pn1.Dispose()
        font1.Dispose() : font2.Dispose()
    End Sub
    ''' <summary>
    ''' Returns the largest length of a Tdisp row among end nodes of drawn elements from k1 to k2.
    ''' Squared lengths are compared and only the winner is square-rooted; a row (3, 4, 0) gives 25,
    ''' then 5. With nothing drawn the result is 0.
    ''' </summary>
    Private Sub DispRange(ByVal k1 As Integer, ByVal k2 As Integer, ByRef deltamax As Single)
        Dim nc, nodei, j, i As Integer
        Dim deltai As Single
        deltamax = 0.0#
        For nc = k1 To k2
            If (KdrawElem(nc) > 0) Then
                For j = 1 To 2
                    nodei = NNelem(nc, j)
                    deltai = 0.0#
                    For i = 1 To 3
                        deltai = deltai + Tdisp(nodei, i) ^ 2
                    Next i
                    If (deltai > deltamax) Then deltamax = deltai
                Next j
            End If
        Next nc
        deltamax = CSng(Math.Sqrt(deltamax))
    End Sub
    ''' <summary>
    ''' Leaves a 40-pixel margin on each side of the picture box. DrawExecute passes this area's
    ''' size to DrawScale, and MousePointDisp keeps its text inside it.
    ''' </summary>
    Private Sub DrawAreaSet()
        Xlower = 40
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40
    End Sub
    ''' <summary>
    ''' Runs the whole draw: it reads the controls, rebuilds the model when InitFlag is 0, projects
    ''' and rescales when KparamChange is set, draws both sets, and records a history slot. Callers
    ''' that open a new history entry increment Nstore first. Other recording draws overwrite the
    ''' current top slot.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)
        Dim deltamax, rlenb, xmin2, xmax2, ymin2, ymax2 As Single
        Dim xrangeP, yrangeP As Single
        Dim i, k, jb As Integer
        Dim XDraw(2), YDraw(2) As Single
        Dim strA As String
        Dim ZoomX, ZoomY As Single
        ZoomX = gr.DpiX : ZoomY = gr.DpiY
        xrangeP = Xupper - Xlower
        yrangeP = Yupper - Ylower
        ' ParamInp can raise KparamChange to 1 when the distance or height factor text has
        ' changed.
        ParamInp()
        If (InitFlag = 0) Then
            AxisDoubleCheck(KE1, KE2, rlenb)
            ' Rlenmax is set only while it is zero (Load clears it), so later draws keep the size
            ' from the first measurement.
            If (Rlenmax = 0.0#) Then Rlenmax = rlenb
            ' Only when not zooming: recentres on the middle of the selected elements' box and
            ' rebuilds the first model set from the data, discarding earlier rotations. A
            ' rectangle zoom sets KmouseDrag to 1, which keeps the current rotated model and
            ' centre.
            If (KmouseDrag = 0) Then
                For i = 1 To 3
                    CenterPos(i) = 0.5 * (AxisMin(i) + AxisMax(i))
                Next i
                For i = 1 To Npoint
                    Xmodel(i) = Xdata(i) - CenterPos(1)
                    Ymodel(i) = Ydata(i) - CenterPos(2)
                    Zmodel(i) = Zdata(i) - CenterPos(3)
                Next i
            End If

            DispRange(KE1, KE2, deltamax)
            strA = "作画範囲の最大変位量＝" + Str(deltamax)
            Lab5Buf = strA
            If (KAnal = 0) Then
                strA = "時間No." + Str(Kstep)
                Lab6Buf = strA + "    時間" + Str(TimeNew)
            Else
                strA = "角度No." + Str(Kstep)
                Lab6Buf = strA + "    角度" + Str(AngleN)
            End If
            ' Label1 shows the title, a line break from Cr, then the displacement text and, seven
            ' spaces later, a step text chosen by KAnal (Kstep with TimeNew, or Kstep with
            ' AngleN).
            Label1.Text = Title + Cr + Lab5Buf + Space(7) + Lab6Buf

            If (KmouseDrag = 0) Then
                For i = 1 To Npoint
                    Xmodel2(i) = Xnew(i) - CenterPos(1)
                    Ymodel2(i) = Ynew(i) - CenterPos(2)
                    Zmodel2(i) = Znew(i) - CenterPos(3)
                Next i
                ' Eye height scales with model size; for example, Rlenmax 10 with HFactor 2 gives
                ' Eyeh 20.
                Eyeh = Rlenmax * HFactor
                ' X 軸と Y軸の回転角はゼロとする。
                TmatrixCalD(0.0#, 0.0#, ZRotate, TransMat)
                ' The same TransMat is applied to both sets so they stay lined up.
                ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
            End If
        End If

        ' Value 1 re-derives Eyeh from HFactor. Value 2, from the Shift rotation, keeps the
        ' current Eyeh.
        If (KparamChange > 0) Then
            If (KparamChange = 1) Then Eyeh = Rlenmax * HFactor
            ' Viewing distance; for example, Rlenmax 10 with DistFactor 3 gives 30.
            Rlenmodel = Rlenmax * DistFactor

            Call CoordiChange(Rlenmodel)
            Call CoordiChange2(Rlenmodel)
            rlenb = 0.8 * Rlenmax
            Call PerspecCalc(KE1, KE2, rlenb, Xview, Yview, Zview, Xscreen, Yscreen)
            Call PerspecCalc(KE1, KE2, rlenb, Xview2, Yview2, Zview2, Xscreen2, Yscreen2)
            ' The screen extents of both projected sets are merged, so the single scale from
            ' DrawScale fits both drawings.
            Call AxisCheckS(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax, Xscreen, Yscreen)
            Call AxisCheckS(KE1, KE2, xmin2, xmax2, ymin2, ymax2, Xscreen2, Yscreen2)
            If (xmin2 < XaxisMin) Then XaxisMin = xmin2
            If (xmax2 > XaxisMax) Then XaxisMax = xmax2
            If (ymin2 < YaxisMin) Then YaxisMin = ymin2
            If (ymax2 > YaxisMax) Then YaxisMax = ymax2
            Call DrawScale(ZoomX, ZoomY, xrangeP, yrangeP, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            ' Called after projection and before drawing; both draw loops read KEorder and NEdraw.
            Call ElemSort(KE1, KE2)
        End If
        ' The black drawing comes first so the blue one is painted over it.
        If Kstruct > 0 Then
            Call PictDraw(gr)
        End If
        Call DispDraw(gr)
        If (KmousePoint > 0) Then Call MousePointDisp(gr)

        ' Skips recording during rotations and window changes (KindRot), undo (Kbackward) and a
        ' node pick (KmousePoint). When Nstore reaches 9, every slot 1 to 8 moves down one, the
        ' oldest slot 0 is dropped, and the new state goes into slot 8.
        If (KindRot = 0 And Kbackward = 0 And KmousePoint = 0) Then
            If (Nstore > 8) Then
                Nstore = 8
                For i = 1 To Nstore
                    jb = i - 1
                    For k = 1 To Nelem
                        KdrawStore(jb, k) = KdrawStore(i, k)
                    Next k
                    KE1Store(jb) = KE1Store(i) : KE2Store(jb) = KE2Store(i)
                    KdispEStore(jb) = KdispEStore(i) : KdispPStore(jb) = KdispPStore(i)
                    KMDragStore(jb) = KMDragStore(i) : KsizeStore(jb) = KsizeStore(i)
                    DistFStore(jb) = DistFStore(i) : HFactStore(jb) = HFactStore(i)
                    LineWStore(jb) = LineWStore(i)
                Next i
            End If
            ' Only the flags of elements KE1 to KE2 are saved, matching what Button6 restores.
            For k = KE1 To KE2
                KdrawStore(Nstore, k) = KdrawElem(k)
            Next k
            KE1Store(Nstore) = KE1 : KE2Store(Nstore) = KE2
            KdispEStore(Nstore) = KdispENum : KdispPStore(Nstore) = KdispPNum
            KMDragStore(Nstore) = KmouseDrag : KsizeStore(Nstore) = KnumSize
            DistFStore(Nstore) = DistFactor : HFactStore(Nstore) = HFactor
            LineWStore(Nstore) = LineWidth
        End If
        ' Both flags are cleared so a later plain redraw reuses the projection unless something
        ' sets them again.
        KparamChange = 0 : KindRot = 0
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Draws a dashed reversible frame between the two Xmouse/Ymouse corners, converted to screen
    ''' coordinates. Drawing the same frame a second time erases it, which MouseMove relies on.
    ''' </summary>
    Private Sub DrawFocusRect2()
        Dim rct As Rectangle
        Dim pt1, pt2 As Point
        ' Corners are ordered so the width and height come out non-negative.
        If (Xmouse(1) <= Xmouse(2)) Then
            pt1.X = CInt(Xmouse(1)) : pt2.X = CInt(Xmouse(2))
        Else
            pt1.X = CInt(Xmouse(2)) : pt2.X = CInt(Xmouse(1))
        End If
        If (Ymouse(1) <= Ymouse(2)) Then
            pt1.Y = CInt(Ymouse(1)) : pt2.Y = CInt(Ymouse(2))
        Else
            pt1.Y = CInt(Ymouse(2)) : pt2.Y = CInt(Ymouse(1))
        End If
        pt1 = PictureBox1.PointToScreen(pt1) : pt2 = PictureBox1.PointToScreen(pt2)
        rct.X = pt1.X : rct.Y = pt1.Y : rct.Width = pt2.X - pt1.X : rct.Height = pt2.Y - pt1.Y
        ControlPaint.DrawReversibleFrame(rct, Color.DarkGray, FrameStyle.Dashed)
    End Sub
    ''' <summary>
    ''' Binds PicImage to PictureBox1, renders into it, then resets zoom and pan to identity.
    ''' </summary>
    Private Sub InitDrawExe()
        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        Call DrawExecute(gr)
        ' InitFlag is set to 2 only after drawing, so DrawExecute still sees the caller's value.
        DrawRatio = 1.0# : InitFlag = 2 : Xmove = 0.0# : Ymove = 0.0#
        gr.Dispose()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Applies TransMat to every second-set point in place: the 3x3 part rotates and column 4 adds
    ''' a shift. For example, an identity matrix with TransMat(1,4) = 2 moves each x by 2. The point
    ''' is copied into x() first so updating Xmodel2 does not disturb the y and z rows.
    ''' </summary>
    Private Sub ModelTrans2(ByVal nb As Integer)
        Dim i, j, k As Integer
        Dim y As Single
        Dim x(3) As Single
        For k = 1 To nb
            x(1) = Xmodel2(k) : x(2) = Ymodel2(k) : x(3) = Zmodel2(k)
            For i = 1 To 3
                y = 0.0#
                For j = 1 To 3
                    y = y + TransMat(i, j) * x(j)
                Next j
                y = y + TransMat(i, 4)
                Select Case i
                    Case 1
                        Xmodel2(k) = y
                    Case 2
                        Ymodel2(k) = y
                    Case 3
                        Zmodel2(k) = y
                End Select
            Next i
        Next k
    End Sub
    ''' <summary>
    ''' Marks node KmousePoint with a purple circle of radius 8 at its blue-drawing position and
    ''' writes four lines of text: the length of its Tdisp row, then the three components. The text
    ''' is placed to stay inside the drawing area.
    ''' </summary>
    Private Sub MousePointDisp(ByRef gr As Graphics)
        Dim StrA As String
        Dim lenb, lenmax, np, k As Integer
        Dim x, x1, y, y1, r As Single
        Dim dp(3) As Single
        Dim Pn1 As New Pen(Color.Purple)
        Dim fontA As New Font("ＭＳ ゴシック", 10, FontStyle.Bold)
        Pn1.Width = 3
        np = KmousePoint
        For k = 1 To 3
            dp(k) = Tdisp(np, k)
        Next k
        x = Xscreen2(np) : y = Yscreen2(np) : Call XYCalc(x, y)
        r = 8 : x1 = 2 * r : Pn1.DashStyle = Drawing2D.DashStyle.Solid
        gr.DrawEllipse(Pn1, x - r, y - r, x1, x1) : x = x - r
        ' Near the right edge the text is moved left to fit about 7 pixels per character. For
        ' example, Xupper 560 with a longest number of 10 characters gives 560 - 91 = 469.
        If (Xupper - x < 121) Then
            lenmax = Len(Str(dp(1)))
            For k = 2 To 3
                lenb = Len(Str(dp(k)))
                If (lenb > lenmax) Then lenmax = lenb
            Next k
            y1 = Xupper - 7 * (3 + lenmax) : If (y1 < x) Then x = y1
        End If
        x1 = 0.5 * (XaxisMax + XaxisMin) : y1 = 0.5 * (YaxisMax + YaxisMin)
        ' x1 now holds the node's y. The node is compared with the projected centre of the axis
        ' range.
        Call XYCalc(x1, y1) : x1 = y
        ' A node above the centre gets the text above the circle, 54 pixels up, unless that goes
        ' past the top. Otherwise the text goes below, unless it would pass Yupper.
        If (y < y1) Then
            y = x1 - r - 54 : If (y < 10) Then y = x1 + r + 5
        Else
            y = x1 + r + 5 : If (Yupper < y + 50) Then y = x1 - r - 54
        End If
        r = CSng(Math.Sqrt(dp(1) ^ 2 + dp(2) ^ 2 + dp(3) ^ 2))
        StrA = "全δ" + Str(r) + vbCrLf
        StrA = StrA + "δX " + Str(dp(1)) + vbCrLf
        StrA = StrA + "δY " + Str(dp(2)) + vbCrLf
        StrA = StrA + "δZ " + Str(dp(3))
        x1 = x - 1 : y1 = y
        gr.DrawString(StrA, fontA, Brushes.White, x1, y1) : x1 = x + 1 : gr.DrawString(StrA, fontA, Brushes.White, x1, y1)
        x1 = x : y1 = y - 1 : gr.DrawString(StrA, fontA, Brushes.White, x1, y1) : y1 = y + 1 : gr.DrawString(StrA, fontA, Brushes.White, x1, y1)
        gr.DrawString(StrA, fontA, Brushes.Purple, x, y)
        Pn1.Dispose() : fontA.Dispose()
    End Sub
    ''' <summary>
    ''' Copies the current settings into the text boxes and the two number checkboxes.
    ''' </summary>
    Private Sub ParamDisp()
        TextDispAll()
        If (KdispENum = 0) Then
            CheckBox1.Checked = False
        Else
            CheckBox1.Checked = True
        End If
        If (KdispPNum = 0) Then
            CheckBox2.Checked = False
        Else
            CheckBox2.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Reads the text boxes and checkboxes back into the settings.
    ''' </summary>
    Private Sub ParamInp()
        TextInputAll()
        If (CheckBox1.Checked = True) Then
            KdispENum = 1
        Else
            KdispENum = 0
        End If
        If (CheckBox2.Checked = True) Then
            KdispPNum = 1
        Else
            KdispPNum = 0
        End If
    End Sub
    ''' <summary>
    ''' Draws the first set in black, in the same KEorder order, without numbers.
    ''' </summary>
    Private Sub PictDraw(ByRef gr As Graphics)
        Dim i, j, ke, k, ke1Draw, ke2Draw As Integer
        Dim x1, x2, xb, y1, y2, yb, rlenb As Single
        Dim XElem(2), YElem(2) As Single

        Dim Pn1 As New Pen(Color.Black)
        Pn1.Width = LineWidth
        For k = 1 To NEdraw
            ke = KEorder(k)
            For j = 1 To 2
                ke1Draw = NNelem(ke, j)
                x1 = Xscreen(ke1Draw) : y1 = Yscreen(ke1Draw)
                XYCalc(x1, y1)
                XElem(j) = x1 : YElem(j) = y1
            Next j

            gr.DrawLine(Pn1, XElem(1), YElem(1), XElem(2), YElem(2))
        Next k
        Pn1.Dispose()
    End Sub
    ''' <summary>
    ''' Re-renders into the bitmap, then paints it straight onto the picture box at the current zoom
    ''' and pan. Unlike InitDrawExe, it keeps DrawRatio, Xmove and Ymove.
    ''' </summary>
    Private Sub ReDrawExe()
        Dim yp, xp As Integer
        Dim gr As Graphics

        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        Call DrawExecute(gr)
        gr.Dispose()

        gr = PictureBox1.CreateGraphics()
        xp = CInt(DrawRatio * PicImage.Width)
        yp = CInt(DrawRatio * PicImage.Height)
        gr.Clear(Color.White)
        gr.DrawImage(PicImage, Xmove, Ymove, xp, yp)
        gr.Dispose()
        Application.DoEvents()
    End Sub
    Private Sub TextDispAll()
        TextBox1.Text = LTrim(Str(DistFactor))
        TextBox2.Text = LTrim(Str(HFactor))
        TextBox3.Text = LTrim(Str(LineWidth))
        TextBox5.Text = LTrim(Str(KnumSize))
    End Sub
    ''' <summary>
    ''' Parses with Val, so text that is not a number reads as 0. LineWidth is clamped to 1 to 3:
    ''' "5" gives 3 and "" gives 1. KnumSize is not limited here; DispDraw replaces values below 1
    ''' with 8.
    ''' </summary>
    Private Sub TextInputAll()
        Dim kflag As Integer
        Dim value As Single
        Dim valueB(2) As Single
        ' Old factors are kept only after the first draw. KparamChange is only ever raised here,
        ' never cleared.
        If (InitFlag > 0) Then
            valueB(1) = DistFactor
            valueB(2) = HFactor
        End If
        DistFactor = CSng(Val(TextBox1.Text))
        HFactor = CSng(Val(TextBox2.Text))
        LineWidth = CInt(Val(TextBox3.Text))
        If (LineWidth < 1) Then
            LineWidth = 1
        ElseIf (LineWidth > 3) Then
            LineWidth = 3
        End If
        KnumSize = CInt(Val(TextBox5.Text))
        If (InitFlag > 0) Then
            For kflag = 1 To 2
                Select Case kflag
                    Case 1
                        value = DistFactor
                    Case 2
                        value = HFactor
                End Select
                If (value <> valueB(kflag)) Then KparamChange = 1
            Next kflag
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        PrintDocument1.Print()
        Application.DoEvents()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Resets to all elements, opens a new history slot, and rebuilds the model with the 30
    ''' rotation.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim k As Integer
        KE1 = 1 : KE2 = Nelem
        For k = 1 To Nelem
            KdrawElem(k) = 1
        Next k
        ' Nstore is incremented before drawing so DrawExecute writes the new state into the new
        ' top slot.
        Nstore = Nstore + 1
        InitFlag = 0

        KmouseDrag = 0 : KindRot = 0 : KparamChange = 1 : ZRotate = 30.0#
        InitDrawExe()
    End Sub
    ''' <summary>
    ''' Redraws the current model with zoom and pan reset and opens a new history slot. The model is
    ''' not rebuilt because InitFlag is 2.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        InitFlag = 2 : ZRotate = 0.0#
        Nstore = Nstore + 1

        KmouseDrag = 0
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Puts the default factors, font size and line width into the text boxes without redrawing.
    ''' KparamChange is raised when distance or height differs, so the next draw, which reads the
    ''' boxes, reprojects.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim value As Single
        Dim valueB(2) As Single
        If (InitFlag > 0) Then
            valueB(1) = DistFactor
            valueB(2) = HFactor
        End If
        DistFactor = 3.0# : HFactor = 2.0#
        KnumSize = 8 : LineWidth = 2
        TextDispAll() : Dim kflag As Integer
        For kflag = 1 To 2
            Select Case kflag
                Case 1
                    value = DistFactor
                Case 2
                    value = HFactor
            End Select
            If (value <> valueB(kflag)) Then KparamChange = 1
        Next kflag
    End Sub

    ''' <summary>
    ''' Undo. The slot being dropped decides the restore mode: if it was recorded after a rectangle
    ''' zoom (KmouseDrag 1), the restored state is rebuilt from the data with InitFlag 0; otherwise
    ''' the current model is kept. Slot 0 is never popped, because Nstore 0 exits.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim i, KM As Integer
        If (Nstore <= 0) Then Exit Sub
        ' KM is read before Nstore is decremented, so it comes from the dropped slot, not the
        ' restored one.
        Kbackward = -1 : KM = KMDragStore(Nstore) : Nstore = Nstore - 1
        KE1 = KE1Store(Nstore) : KE2 = KE2Store(Nstore) : KdispENum = KdispEStore(Nstore)
        KdispPNum = KdispPStore(Nstore) : KnumSize = KsizeStore(Nstore)
        DistFactor = DistFStore(Nstore) : HFactor = HFactStore(Nstore)
        LineWidth = LineWStore(Nstore) : ParamDisp()
        For i = KE1 To KE2
            KdrawElem(i) = KdrawStore(Nstore, i)
        Next i
        KmouseDrag = 0 : KindRot = 0
        If (KM > 0) Then
            InitFlag = 0 : ZRotate = 30.0#
        Else
            InitFlag = 2 : ZRotate = 0.0#
        End If

        KparamChange = 1
        Call InitDrawExe()
        Kbackward = 0
    End Sub

    ''' <summary>
    ''' Toggles Kscreen between the full working area and a fixed 792x651 window with a 600x450
    ''' picture. It calls OptFileOut, then rebuilds the bitmap at the new size. KindRot 1 keeps this
    ''' draw out of the history.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If (Kscreen = 0) Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        OptFileOut()
        If (Kscreen = 0) Then
            Me.DesktopBounds = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 160)
        Else
            SetDesktopBounds(0, 0, 792, 651)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If

        InitFlag = 2
        KmouseDrag = 0 : KindRot = 1 : KparamChange = 1 : ZRotate = 0.0#
        DrawAreaSet()
        ' The old bitmap is released before a new one matching the resized box replaces it;
        ' InitDrawExe binds it to the picture box.
        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Rebuilds the current selection from the data with the 30 rotation, without adding a history
    ''' slot.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ZRotate = 30.0# : InitFlag = 0
        KmouseDrag = 0 : KindRot = 1 : KparamChange = 1
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Shift+left starts a rotation gesture with both corners at the press point. Left alone starts
    ''' a zoom frame. Middle starts a pan. Right picks a node.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim kp As Integer
        Dim xa, rxa, rya, ra As Single
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                If (KeyShift > 0) Then
                    ' Strict bounds ignore presses on the border pixels.
                    If (e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                        Xmb = e.X : Ymb = e.Y
                        Xmouse(1) = Xmb : Ymouse(1) = Ymb
                        Xmouse(2) = Xmb : Ymouse(2) = Ymb
                    End If
                Else
                    If (e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                        Xmb = e.X : Ymb = e.Y
                        Xmouse(1) = Xmb : Ymouse(1) = Ymb
                        Xms = Xmb : Yms = Ymb
                        KmouseDrag = 1
                    End If
                End If
            Case System.Windows.Forms.MouseButtons.Middle
                If (e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                    Xm0 = e.X : Ym0 = e.Y
                    ' A release without a move past the dead zone then pans by nothing.
                    Xm1 = e.X : Ym1 = e.Y
                End If
            Case System.Windows.Forms.MouseButtons.Right
                ' Undoes pan and zoom to get bitmap coordinates; for example, e.X 300, Xmove 100
                ' and DrawRatio 2 give 100.
                rxa = CSng((e.X - Xmove) / DrawRatio)
                rya = CSng((e.Y - Ymove) / DrawRatio)
                Call MouseCalcS(rxa, xa, rya, ra)
                Call MousePointSearch(KE1, KE2, kp, xa, ra, Xscreen2, Yscreen2)

                KmousePoint = kp
                Call ReDrawExe()
        End Select
    End Sub

    ''' <summary>
    ''' Wheel messages go to the focused control, so selecting the box on entry lets
    ''' PictureBox1_MouseWheel receive them.
    ''' </summary>
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Select()
    End Sub

    ''' <summary>
    ''' Shift+left only tracks the second corner. Left erases the previous frame (KmouseDrag 2),
    ''' rebuilds the frame from the press point, and draws it again. Middle previews the pan without
    ''' changing Xmove and Ymove.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim kdist As Integer
        Dim xmove1, ymove1 As Single
        Dim ktemp As Integer
        If (e.Button = MouseButtons.Left) Then
            If (KeyShift > 0) Then
                If (e.X <> Xmb Or e.Y <> Ymb) Then
                    If (e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                        Xmb = e.X : Ymb = e.Y
                        Xmouse(2) = Xmb : Ymouse(2) = Ymb
                    End If
                End If
            Else
                If (e.X <> Xmb Or e.Y <> Ymb) Then
                    If (e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                        ' Drawing the reversible frame a second time at the old corners removes it
                        ' before the new one is drawn.
                        If (KmouseDrag > 1) Then
                            Call DrawFocusRect2() : KmouseDrag = 1
                        End If
                        Xmb = e.X : Ymb = e.Y
                        ' The frame runs from the press point to the cursor, smaller corner first.
                        Xmouse(1) = Xms : Ymouse(1) = Yms
                        Xmouse(2) = Xmb : Ymouse(2) = Ymb
                        If (Xmouse(1) > Xmouse(2)) Then
                            ktemp = CInt(Xmouse(1)) : Xmouse(1) = Xmouse(2) : Xmouse(2) = ktemp
                        End If
                        If (Ymouse(1) > Ymouse(2)) Then
                            ktemp = CInt(Ymouse(1)) : Ymouse(1) = Ymouse(2) : Ymouse(2) = ktemp
                        End If
                        XYfocus.X = CInt(Xmouse(1)) : XYfocus.Y = CInt(Ymouse(1))
                        XYfocus.Width = CInt(Xmouse(2) - Xmouse(1))
                        XYfocus.Height = CInt(Ymouse(2) - Ymouse(1))
                        Call DrawFocusRect2() : KmouseDrag = 2
                    End If
                End If
            End If
            Exit Sub
        End If

        If (e.Button <> MouseButtons.Middle) Then Exit Sub
        ' Moves are ignored until the cursor is more than 5 pixels from both the press point and
        ' the last accepted point.
        kdist = 5
        If (Math.Abs(e.X - Xm0) > kdist Or Math.Abs(e.Y - Ym0) > kdist) Then
            If (Math.Abs(e.X - Xm1) > kdist Or Math.Abs(e.Y - Ym1) > kdist) Then
                If (e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                    Xm1 = e.X : Ym1 = e.Y
                    ' Preview offset only. For example, Xmove 0 with a press at 100 and the cursor
                    ' at 130 draws at 30; MouseUp commits the offset.
                    xmove1 = Xmove + Xm1 - Xm0
                    ymove1 = Ymove + Ym1 - Ym0

                    Dim gr As Graphics = PictureBox1.CreateGraphics()
                    Dim xp As Integer = CInt(DrawRatio * PicImage.Width)
                    Dim yp As Integer = CInt(DrawRatio * PicImage.Height)
                    gr.Clear(Color.White)
                    gr.DrawImage(PicImage, xmove1, ymove1, xp, yp)
                    gr.Dispose()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shift+left applies a rotation chosen by where the gesture lay. Plain left offers to zoom
    ''' into the framed elements. Middle commits the pan.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim nc, k1, k2, lenX, lenY, ke, kc, Krot As Integer
        Dim angleR, xa, xb, xc, xd, yap, ybp, scalerot, rotate As Single
        Dim TmatBuf(4, 4) As Single
        Dim Kdraw(), kmsgA As Integer
        Dim gr As Graphics = PictureBox1.CreateGraphics()
        If (e.Button = MouseButtons.Left) Then

            If (KeyShift > 0) Then
                KindRot = 1 : InitFlag = 2
                lenX = CInt(Xmouse(2) - Xmouse(1))
                lenY = CInt(Ymouse(2) - Ymouse(1))
                ' Gestures of 50 pixels or less in both directions do nothing.
                If (Math.Abs(lenX) > 50 Or Math.Abs(lenY) > 50) Then
                    xa = 0.2 * PictureBox1.Width : xb = 0.8 * PictureBox1.Width
                    yap = 0.2 * PictureBox1.Height : ybp = 0.8 * PictureBox1.Height
                    ' Both y values inside the top or bottom 20% strip rotate by the third
                    ' TmatrixCalD argument, 3 per 50 pixels of horizontal travel: 100 pixels give
                    ' 6. Both x values inside the left or right 20% strip use the first argument
                    ' with vertical travel instead.
                    If (((Ymouse(1) < yap) And (Ymouse(2) < yap)) Or ((Ymouse(1) > ybp) And (Ymouse(2) > ybp))) Then
                        scalerot = CSng(3.0# * lenX / 50.0#)
                        TmatrixCalD(0.0#, 0.0#, scalerot, TransMat)
                        ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
                    ElseIf (((Xmouse(1) < xa) And (Xmouse(2) < xa)) Or ((Xmouse(1) > xb) And (Xmouse(2) > xb))) Then

                        TmatrixCalD(CSng(3.0# * lenY / 50.0#), 0.0#, 0.0#, TransMat)
                        ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
                    Else

                        ' xc and the y sum are twice the gesture's centre, so comparing them with
                        ' the full width and height picks a quadrant: top-right 1, top-left 2,
                        ' bottom-left 3, bottom-right 4.
                        xc = Xmouse(1) + Xmouse(2)
                        If ((Ymouse(1) + Ymouse(2)) < PictureBox1.Height) Then
                            If (xc < PictureBox1.Width) Then
                                Krot = 2
                            Else
                                Krot = 1
                            End If
                        Else
                            If (xc < PictureBox1.Width) Then
                                Krot = 3
                            Else
                                Krot = 4
                            End If
                        End If
                        Call RotateCalc(Krot, rotate)
                        If (Krot > 0) Then
                            ' EyeAngle is the arctangent of Eyeh over Rlenmodel, times 180 and
                            ' divided by Pai. The rotation is wrapped between tilts of 90 -
                            ' EyeAngle and EyeAngle - 90, combined through TmatMulti.
                            EyeAngle = CSng(Math.Atan(Eyeh / Rlenmodel) * 180.0# / Pai)
                            TmatrixCalE(90 - EyeAngle, 0.0#, 0.0#, TransMat)
                            TmatrixCalD(0.0#, 0.0#, rotate, TmatBuf)
                            TmatMulti(TransMat, TmatBuf)
                            TmatrixCalE(EyeAngle - 90, 0.0#, 0.0#, TransMat)
                            TmatMulti(TmatBuf, TransMat)
                            ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                            ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
                        End If
                    End If
                    ' KparamChange 2 keeps Eyeh, and with InitFlag 2 and KindRot 1 the model is
                    ' not rebuilt and no history slot is added.
                    KparamChange = 2 : Call InitDrawExe()
                    Xmouse(1) = Xmouse(2) : Ymouse(1) = Ymouse(2)
                End If
            Else
                kmsgA = 0 : KindRot = 0
                Call DrawFocusRect(gr)
                ' The corners are copied because Xmouse and Ymouse are overwritten with bitmap
                ' coordinates below.
                xa = Xmouse(1) : yap = Ymouse(1)
                xb = Xmouse(2) : ybp = Ymouse(2)
                If (e.Button = MouseButtons.Left) Then
                    kc = MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大")
                    If (kc = vbYes) Then
                        Xmouse(1) = (xa - Xmove) / DrawRatio : Ymouse(1) = (yap - Ymove) / DrawRatio
                        Xmouse(2) = (xb - Xmove) / DrawRatio : Ymouse(2) = (ybp - Ymove) / DrawRatio
                        Call MouseCalc()
                        ' The element range and flags are saved so they can be restored if
                        ' ElemSearch finds nothing inside the frame.
                        k1 = KE1 : k2 = KE2 : ReDim Kdraw(Nelem)
                        For nc = k1 To k2 : Kdraw(nc) = KdrawElem(nc) : Next nc
                        Call ElemSearch(KE1, KE2, Xscreen2, Yscreen2)
                        If (KE1 < 1) Then
                            Call MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
                            KE1 = k1 : KE2 = k2
                            For nc = k1 To k2 : KdrawElem(nc) = Kdraw(nc) : Next nc
                        Else
                            kmsgA = 1
                        End If
                    End If
                End If
                ' A declined or empty zoom just redraws, which also clears the frame. A successful
                ' one opens a history slot and rebuilds with KmouseDrag 1, keeping the centre and
                ' rotation but fitting the scale to the found elements.
                If (kmsgA = 0) Then
                    Call ReDrawExe()
                Else
                    Nstore = Nstore + 1
                    KmouseDrag = 1 : InitFlag = 0 : KparamChange = 1 : PicImage.Dispose()
                    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height) : Call InitDrawExe()
                End If
                KmouseDrag = 0
            End If
        ElseIf (e.Button = MouseButtons.Middle) Then
            KindRot = 0 : Xmove = Xmove + Xm1 - Xm0 : Ymove = Ymove + Ym1 - Ym0
        End If
        gr.Dispose()
    End Sub
    ''' <summary>
    ''' Zooms by 1.1 or 0.9 per wheel event while keeping the bitmap point under the cursor still.
    ''' For example, e.X 200, Xmove 0 and alpha 1.1 give Xmove 200 - 220 = -20.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        Dim yp, xp, numClicks, xb, yb As Integer
        Dim alpha As Single
        Dim gr As Graphics

        If e.Delta <> 0 Then
            xb = CInt(e.X - Xmove) : yb = CInt(e.Y - Ymove)
            gr = PictureBox1.CreateGraphics()
            If (e.Delta > 0) Then
                alpha = 1.1
            Else
                alpha = 0.9
            End If
            DrawRatio = alpha * DrawRatio
            Xmove = e.X - alpha * xb : Ymove = e.Y - alpha * yb

            xp = CInt(DrawRatio * PicImage.Width)
            yp = CInt(DrawRatio * PicImage.Height)
            gr.Clear(Color.White)
            gr.DrawImage(PicImage, Xmove, Ymove, xp, yp)
            gr.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Prints the title, the two label texts, the distance and height factors, DispRatio, and the
    ''' unzoomed bitmap scaled to 600x450 at (20,140).
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim g As Graphics = e.Graphics
        Dim strA As String
        Dim font1 As New Font("ＭＳ ゴシック", 12)
        Dim font2 As New Font("ＭＳ ゴシック", 10)
        Dim brush1 As Brush = New SolidBrush(Color.Black)
        g.DrawString(Title, font1, brush1, 20, 20)
        g.DrawString(Lab5Buf, font2, brush1, 20, 40)
        g.DrawString(Lab6Buf, font2, brush1, 20, 60)
        strA = "    視点とモデルの距離倍率＝"
        strA = strA + Str(DistFactor)
        g.DrawString(strA, font2, brush1, 20, 80)
        strA = "    視点の高さ倍率＝"
        strA = strA + Str(HFactor)
        g.DrawString(strA, font2, brush1, 20, 100)
        strA = "変位作画の倍率" + Str(DispRatio)
        g.DrawString(strA, font2, brush1, 20, 120)
        g.DrawImage(PictureBox1.Image, 20, 140, 600, 450)
        font1.Dispose() : font2.Dispose() : brush1.Dispose()
    End Sub

    Private Sub Bars3VRPos6_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' Set by any key press made with Shift down, and cleared by the next key release of any
        ' kind.
        If ((e.Modifiers And Keys.Shift) = Keys.Shift) Then KeyShift = 1
    End Sub
    Private Sub Bars3VRPos6_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MyBase.KeyPress
        ' Escape clears a picked node and redraws without its marker.
        If (e.KeyChar = Chr(Keys.Escape)) And (KmousePoint > 0) Then KmousePoint = 0 : ReDrawExe()
    End Sub
    Private Sub Bars3VRPos6_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyUp
        KeyShift = 0
    End Sub
    Private Sub Bars3VRPos6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'スタート時の全体処理
        ReDim Xmouse(2) : ReDim Ymouse(2)
        ' The second-set, view and screen arrays are sized by Npoint and indexed from 1.
        ReDim Xmodel2(Npoint) : ReDim Ymodel2(Npoint) : ReDim Zmodel2(Npoint)
        ReDim Xscreen2(Npoint) : ReDim Yscreen2(Npoint)
        ReDim Xview2(Npoint) : ReDim Yview2(Npoint) : ReDim Zview2(Npoint)
        If (Kscreen = 0) Then
            Me.DesktopBounds = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 160)
        Else
            SetDesktopBounds(0, 0, 792, 651)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If
        Label1.Text = Title : Rlenmax = 0.0#
        ' In a single-line If, both assignments after Then depend on the condition, so defaults
        ' are set only when DistFactor is still zero.
        If (DistFactor = 0.0#) Then DistFactor = 3.0# : HFactor = 2.0#
        ' Nstore 0 starts an empty history; the first draw records into slot 0.
        LineWidth = 2 : ParamDisp() : ReDim KdrawStore(8, Nelem) : Nstore = 0
        Call DispRateSet(DispRatio, Tdisp) : TextBox4.Text = Str(DispRatio)
        ReDim Xnew(Npoint) : ReDim Ynew(Npoint) : ReDim Znew(Npoint) : Call AxisSet(Tdisp)
        Kstruct = 1 : Button11.Text = "構造図消去"
        KmouseDrag = 0 : InitFlag = 0 : KparamChange = 1 : KindRot = 0 : ZRotate = 30.0#
        KmousePoint = 0 : DrawAreaSet() : PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height) : Call InitDrawExe()
    End Sub

    ''' <summary>
    ''' Before the first draw (InitFlag 0) nothing happens. Afterwards it enforces the 792x651
    ''' minimum and keeps 176 and 160 pixels around the box for the controls. It then rebuilds the
    ''' bitmap and draws with zoom and pan reset. The draw records into the current top slot without
    ''' advancing Nstore.
    ''' </summary>
    Private Sub Bars3VRPos6_ResizeEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Dim gr As Graphics
        If (InitFlag > 0) Then
            If (Me.Width < 792) Then Me.Width = 792
            If (Me.Height < 651) Then Me.Height = 651
            PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 160)
            InitFlag = 2 : KparamChange = 1 : PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            gr = Graphics.FromImage(PictureBox1.Image)
            ' The drawing area is reset after the box size changes, since DrawAreaSet reads the
            ' new width and height.
            Call DrawAreaSet()
            gr.Clear(Color.White)
            Call DrawExecute(gr)
            DrawRatio = 1.0# : Xmove = 0.0# : Ymove = 0.0#
            gr.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Opens a MouseShift form without blocking this one.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim Form1 As MouseShift = New MouseShift
        Form1.Show()
    End Sub

    ''' <summary>
    ''' Reads DispRatio from its text box, calls AxisSet on Tdisp, and redraws rebuilt from the
    ''' data. No history slot is added.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        DispRatio = CSng(Val(TextBox4.Text))
        Call AxisSet(Tdisp) : KmouseDrag = 0 : InitFlag = 0
        KparamChange = 1 : KindRot = 0 : ZRotate = 30.0#
        KmousePoint = 0
        Call InitDrawExe()
    End Sub

    ''' <summary>
    ''' Toggles the black drawing and swaps the button caption, then rebuilds and redraws with any
    ''' picked node cleared.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        If (Kstruct = 0) Then
            Kstruct = 1
            Button11.Text = "構造図消去"
        Else
            Kstruct = 0 : Button11.Text = "構造図作画"
        End If
        KmouseDrag = 0 : InitFlag = 0 : KparamChange = 1 : KindRot = 0
        ZRotate = 30.0# : KmousePoint = 0
        Call InitDrawExe()
    End Sub

End Class
