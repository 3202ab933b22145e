' Reads a value per node from a results file, then draws the bar model as a perspective view into
' an off-screen bitmap. Each node gets a circle whose size follows its value, red when positive
' and blue otherwise, and the window lets the user rotate, frame-zoom, wheel-zoom, pan, undo and
' print. Every full render goes through InitDrawExe or ReDrawExe into DrawExecute, which runs
' these steps in order: read controls, optionally recentre, re-project, draw elements, scale and
' draw circles, set captions, push a history snapshot. The flags InitFlag, KparamChange, KindRot,
' Kbackward and KmouseDrag are set by the event handlers before each call and decide which of
' these steps run. Wheel zoom and middle-button pan only repaint the existing bitmap, scaled by
' DrawRatio and shifted by Xmove/Ymove, without re-rendering.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Public Class Bars3VRPos3
    ''' <summary>
    ''' Off-screen bitmap that every full render draws into. The picture box shows it, and pan and
    ''' wheel zoom repaint scaled copies of it. It is disposed and recreated at the picture box's
    ''' size whenever that size may have changed.
    ''' </summary>
    Dim PicImage As Bitmap
    ''' <summary>
    ''' Caption lines built in DrawExecute, shown in Label1 and printed again by
    ''' PrintDocument1_PrintPage.
    ''' </summary>
    Dim LabBuf, Lab4Buf As String
    ''' <summary>
    ''' InitFlag 0 makes the next DrawExecute recentre the model and apply ZRotate, while 2 keeps
    ''' the current orientation. KparamChange 1 or 2 forces re-projection, and only 1 also resets
    ''' Eyeh. KindRot 1 or Kbackward -1 stops DrawExecute from pushing a history snapshot.
    ''' KmouseDrag is 1 while a zoom frame is pressed and 2 once a reversible frame is on screen and
    ''' must be erased.
    ''' </summary>
    Dim InitFlag, Kbackward, KdispENum, KdispPNum, KeyShift, KindRot, KmouseDrag, KparamChange, KstressDisp As Integer
    ''' <summary>
    ''' Index of the newest history slot, 0 to 8. Actions that should become a new undo step
    ''' increment it before drawing, so DrawExecute writes into the next slot.
    ''' </summary>
    Dim Nstore As Integer
    ''' <summary>
    ''' DrawRatio, Xmove and Ymove scale and offset the bitmap when painted on the control, and are
    ''' reset to 1, 0 and 0 by each InitDrawExe. Xm0/Ym0 is the middle-button press point and
    ''' Xm1/Ym1 the last accepted pan position. Xmb/Ymb is the last left-button position.
    ''' </summary>
    Dim DispFactor, DrawRatio, Xm0, Ym0, Xm1, Ym1, Xmb, Ymb, Xmove, Ymove As Single
    ' The press point of a zoom drag, the fixed corner of its frame.
    Dim Xms, Yms As Single
    Dim XYfocus As Rectangle
    ''' <summary>
    ''' History arrays with slots 0 to 8. KdrawStore is re-dimensioned in Load to (8, Nelem), one
    ''' row of element draw flags per slot.
    ''' </summary>
    Dim KdispEStore(8), KdispPStore(8), KdrawStore(,), KE1Store(8), KE2Store(8) As Integer
    Dim Kelem(), KMDragStore(8), KsizeStore(8), KstdispStore(8) As Integer
    Dim DispFStore(8), DistFStore(8), HFactStore(8) As Single
    '
    Private Sub CfileInput2U(ByVal fxx As String)
        ' Fills Tu and Kelem from the file fxx. For a node shared by several drawn elements it
        ' keeps one value, the most extreme for the current Kvalue, and records in Kelem which
        ' element supplied it. Kelem must already be sized to Npoint, which Load does before
        ' calling this. Kqelem is local and starts at zero, so every node is unset on entry.
        Dim i, j, k, Kmat, Kq As Integer
        Dim Tu1 As Single
        Dim Tsplit() As String
        Dim Kqelem(Npoint) As Integer
        Dim frs As IO.StreamReader
        '
        frs = New IO.StreamReader(fxx)
        ' The first two lines are skipped as headers.
        frs.ReadLine()
        frs.ReadLine()
        ' Each element contributes exactly two lines in element order, one per end. Field 1 is the
        ' node number and field 2 the value; field 0 is not read.
        For j = 1 To Nelem
            For i = 1 To 2
                Tsplit = frs.ReadLine.Split(","c)
                k = CInt(Tsplit(1))
                Tu1 = CSng(Tsplit(2))
                ' Lines of elements that are not drawn are read and discarded, so their nodes keep
                ' whatever Tu and Kelem already held.
                If KdrawElem(j) > 0 Then
                    If Kqelem(k) = 0 Then
                        Tu(k) = Tu1
                        Kelem(k) = j
                        Kqelem(k) = 1
                    Else
                        Kq = 0
                        ' Kvalue 2, 4 and 6 (the "min" captions in DrawExecute) keep the smaller
                        ' value, and every other Kvalue keeps the larger. Example: node 5 on
                        ' element 3 with 2.0 and element 7 with -1.5 ends as 2.0 from element 3
                        ' for Kvalue 1, but -1.5 from element 7 for Kvalue 2.
                        Select Case Kvalue
                            Case 2, 4, 6
                                If Tu1 < Tu(k) Then
                                    Kq = 1
                                End If
                            Case Else
                                If Tu1 > Tu(k) Then
                                    Kq = 1
                                End If
                        End Select
                        ' The comparison is strict, so on a tie the element read first stays the
                        ' owner in Kelem.
                        If Kq > 0 Then
                            Tu(k) = Tu1
                            Kelem(k) = j
                        End If
                    End If
                End If
            Next
        Next
        frs.Close()
    End Sub
    ''' <summary>
    ''' Draws, for every drawn element in KEorder sequence, a short green stub at each end and a
    ''' circle of radius |value|*ratiodraw at the node. It returns the largest and smallest values
    ''' drawn through smax and smin, which stay as passed in if no node qualifies. Values are
    ''' labelled on every node when KstressDisp is set, otherwise only at the maximum and minimum
    ''' afterwards.
    ''' </summary>
    Private Sub DispDraw(ByVal gr As Graphics, ByRef smax As Single, ByRef smin As Single, ByVal ratiodraw As Single)
        Dim jq, k, k1, k2, km1, km2, i, j, ii, jj As Integer
        Dim Skij, s2, s3, Xtmax, Ytmax, Dr2, Xddk, Ydd1, Ydd2, Ztd1 As Single
        Dim Stxt As String
        Dim Etmax(2), Ntmax(2) As Integer
        Dim pen1 As New Pen(Color.LightGreen, 3)
        '
        If KnumSize < 1 Then KnumSize = 8
        Dim ftt As New Font("ＭＳ ゴシック", KnumSize)
        Dim brush1 As New SolidBrush(Color.Red)
        Dim brush2 As New SolidBrush(Color.Blue)
        '
        jq = 0
        ' Only the first NEdraw entries of KEorder are visited, in that order, so later elements
        ' paint over earlier ones.
        For ii = 1 To NEdraw
            j = KEorder(ii)
            If KdrawElem(j) > 0 Then
                For k = 1 To 2
                    km1 = NNelem(j, k)
                    ' A node is drawn only by the element recorded in Kelem, so a node shared by
                    ' several elements gets one circle and one label.
                    If j = Kelem(km1) Then
                        Skij = Tu(km1)
                        ' The first qualifying node seeds both extremes. After that ElseIf lets a
                        ' value move only one of them.
                        If jq = 0 Then
                            smax = Skij
                            smin = Skij
                            Etmax(1) = j  '1=max, 2=min
                            Etmax(2) = j
                            Ntmax(1) = km1
                            Ntmax(2) = km1
                            jq = 1
                        Else
                            If Skij > smax Then
                                smax = Skij
                                Etmax(1) = j
                                Ntmax(1) = km1
                            ElseIf Skij < smin Then
                                smin = Skij
                                Etmax(2) = j
                                Ntmax(2) = km1
                            End If
                        End If
                        '
                        Dr2 = Math.Abs(Skij) * ratiodraw
                        Xtmax = Xscreen(km1)
                        Ytmax = Yscreen(km1)
                        If k = 1 Then
                            km2 = NNelem(j, 2)
                        Else
                            km2 = NNelem(j, 1)
                        End If
                        ' The stub runs from the node 8 % of the way toward the element's other
                        ' end, blended in raw screen coordinates before XYCalc. Example: node at
                        ' (100,0) and other end at (200,0) gives (108,0).
                        Xddk = 0.92 * Xtmax + 0.08 * Xscreen(km2)
                        Ydd2 = 0.92 * Ytmax + 0.08 * Yscreen(km2)
                        XYCalc(Xtmax, Ytmax)
                        XYCalc(Xddk, Ydd2)
                        gr.DrawLine(pen1, Xtmax, Ytmax, Xddk, Ydd2)
                        ' The ellipse's bounding box is the square of side 2*Dr2 centred on the
                        ' node, which makes it a circle around the node.
                        Xddk = Xtmax - Dr2
                        Ydd1 = Ytmax - Dr2
                        Ydd2 = 2 * Dr2
                        If Skij > 0 Then
                            gr.DrawEllipse(Pens.Red, Xddk, Ydd1, Ydd2, Ydd2)
                        Else
                            gr.DrawEllipse(Pens.Blue, Xddk, Ydd1, Ydd2, Ydd2)
                        End If
                        ' Labels sit above the circle, 15 px over its top and shifted left 3 px
                        ' per character. Four white copies offset by 1 px form a halo before the
                        ' coloured text goes on top.
                        If KstressDisp > 0 Then
                            Stxt = Str(Skij)
                            Xtmax = Xtmax - 3 * Len(Stxt)
                            Ytmax = Ytmax - Dr2 - 15
                            s2 = Xtmax - 1
                            s3 = Ytmax
                            gr.DrawString(Stxt, ftt, Brushes.White, s2, s3)
                            s2 = Xtmax + 1
                            gr.DrawString(Stxt, ftt, Brushes.White, s2, s3)
                            s2 = Xtmax
                            s3 = Ytmax - 1
                            gr.DrawString(Stxt, ftt, Brushes.White, s2, s3)
                            s3 = Ytmax + 1
                            gr.DrawString(Stxt, ftt, Brushes.White, s2, s3)
                            If Skij > 0 Then
                                gr.DrawString(Stxt, ftt, brush1, Xtmax, Ytmax)
                            Else
                                gr.DrawString(Stxt, ftt, brush2, Xtmax, Ytmax)
                            End If
                        End If
                    End If
                Next
            End If
        Next
        '
        If KstressDisp = 0 Then
            For k = 1 To 2
                km1 = Etmax(k)
                km2 = Ntmax(k)
                Select Case k
                    Case 1
                        Skij = smax
                    Case 2
                        Skij = smin
                End Select
                Stxt = Str(Skij)
                Dr2 = Math.Abs(Skij) * ratiodraw
                Xtmax = Xscreen(km2)
                Ytmax = Yscreen(km2)
                XYCalc(Xtmax, Ytmax)
                Xtmax = Xtmax - 3 * Len(Stxt)
                Ytmax = Ytmax - Dr2 - 15
                s2 = Xtmax - 1
                s3 = Ytmax
                gr.DrawString(Stxt, ftt, Brushes.White, s2, s3)
                s2 = Xtmax + 1
                gr.DrawString(Stxt, ftt, Brushes.White, s2, s3)
                s2 = Xtmax
                s3 = Ytmax - 1
                gr.DrawString(Stxt, ftt, Brushes.White, s2, s3)
                s3 = Ytmax + 1
                gr.DrawString(Stxt, ftt, Brushes.White, s2, s3)
                If Skij > 0 Then
                    gr.DrawString(Stxt, ftt, brush1, Xtmax, Ytmax)
                Else
                    gr.DrawString(Stxt, ftt, brush2, Xtmax, Ytmax)
                End If
            Next
        End If
        pen1.Dispose()
        ftt.Dispose()
        brush1.Dispose()
        brush2.Dispose()
    End Sub
    ''' <summary>
    ''' Finds the largest |Tu| over both ends of the drawn elements k1 to k2 and returns ratio =
    ''' dmax/tmax, so the biggest circle gets radius dmax. Example: dmax 20 and tmax 250 give 0.08,
    ''' so a value of 125 draws with radius 10.
    ''' </summary>
    Private Sub DispScale(ByVal k1 As Integer, ByVal k2 As Integer, ByVal dmax As Single, ByRef ratio As Single)
        Dim i, j, k, km1 As Integer
        Dim s1, tmax As Single
        tmax = 0
        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                For k = 1 To 2
                    km1 = NNelem(i, k)
                    s1 = Math.Abs(Tu(km1))
                    If s1 > tmax Then
                        tmax = s1
                    End If
                Next
            End If
        Next
        ' When every value is zero the ratio is 0 and all circles collapse to points, which avoids
        ' a division by zero.
        If tmax > 0 Then
            ratio = dmax / tmax
        Else
            ratio = 0
        End If
    End Sub
    '
    Private Sub DrawAreaSet()
        ' Sets a 40 px margin on all four sides of the picture box for DrawExecute's drawing
        ' ranges. It must run after any change of the picture box size and before the next render.
        Xlower = 40
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40
    End Sub
    ''' <summary>
    ''' Renders one complete frame into gr and updates the captions and undo history. What it
    ''' recomputes depends on the flags set by the caller, and it clears KparamChange and KindRot
    ''' when done.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)
        Dim Stx, Stxt As String
        Dim i, ii, k1, km1, kj As Integer
        Dim s1, Dxrange, Dyrange, Len1 As Single
        Dim Dxmax, rat1, Ratiod, s2, s3, s4, s5 As Single
        Dim xdpi, ydpi As Single
        '
        Stx = ""
        xdpi = gr.DpiX
        ydpi = gr.DpiY
        Dxrange = Xupper - Xlower
        Dyrange = Yupper - Ylower
        ' Reading the text boxes first can itself set KparamChange, or reset InitFlag to 0 when
        ' DispFactor changed, before the checks below.
        Call ParamInp()
        ' InitFlag 0 means a fresh view. AxisCheck runs over the elements KE1 to KE2 and yields
        ' Dxmax.
        If InitFlag = 0 Then
            Call AxisCheck(KE1, KE2, Dxmax, Xnew, Ynew, Znew)
            ' Load zeroes Rlenmax, so it takes Dxmax from the first full draw and then stays fixed
            ' for the life of the form.
            If Rlenmax = 0 Then Rlenmax = Dxmax
            ' After a frame zoom KmouseDrag is 1, so the model is neither recentred nor
            ' re-rotated, and the zoomed element set keeps the current model coordinates.
            If KmouseDrag = 0 Then
                ' The centre is the midpoint of the axis extents. Example: x from 0 to 10 gives a
                ' centre of 5, so a node at x=10 gets Xmodel 5.
                For i = 1 To 3
                    CenterPos(i) = 0.5 * (AxisMin(i) + AxisMax(i))
                Next
                For kj = 1 To Npoint
                    Xmodel(kj) = Xnew(kj) - CenterPos(1)
                    Ymodel(kj) = Ynew(kj) - CenterPos(2)
                    Zmodel(kj) = Znew(kj) - CenterPos(3)
                Next
                Eyeh = Rlenmax * HFactor
                TmatrixCalD(0, 0, ZRotate, TransMat)
                Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
            End If
        End If
        '
        If KparamChange > 0 Then
            ' KparamChange 2 comes from a Shift-drag rotation and keeps the eye height that the
            ' rotation was computed with.
            If KparamChange = 1 Then
                Eyeh = Rlenmax * HFactor
            End If
            ' Example: Rlenmax 10 and DistFactor 3 give Rlenmodel 30, and Len1 is 8.
            Rlenmodel = Rlenmax * DistFactor
            Call CoordiChange(Rlenmodel)
            Len1 = 0.8 * Rlenmax
            ' Xscreen and Yscreen are handed to PerspecCalc and then to AxisCheckS, so this order
            ' must be kept.
            Call PerspecCalc(KE1, KE2, Len1, Xview, Yview, Zview, Xscreen, Yscreen)
            Call AxisCheckS(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax, Xscreen, Yscreen)
            Call DrawScale(xdpi, ydpi, Dxrange, Dyrange, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            Call ElemSort(KE1, KE2)
        End If
        '
        Call InitialDraw(gr)
        ' Circle size scales with DispFactor: the largest circle gets a radius of 20*DispFactor
        ' px.
        rat1 = 20 * DispFactor
        Call DispScale(KE1, KE2, rat1, Ratiod)
        Call DispDraw(gr, s4, s5, Ratiod)
        ' Kvalue selects the caption for the quantity shown. Any value outside 1 to 8 leaves it
        ' empty.
        Select Case Kvalue
            Case 1
                Stx = "σf max"
            Case 2
                Stx = "σf min"
            Case 3
                Stx = "σb max"
            Case 4
                Stx = "σb min"
            Case 5
                Stx = "σA max"
            Case 6
                Stx = "σA min"
            Case 7
                Stx = "τA max"
            Case 8
                Stx = "τp max"
        End Select
        ' The caption shows the drawn range from the minimum s5 to the maximum s4, as returned by
        ' DispDraw.
        Stxt = "応力図  " + Stx + "    作画範囲の値＝" + Str(s5)
        Stxt = Stxt + "～" + Str(s4)
        LabBuf = Stxt
        If KAnal = 0 Then
            Stxt = "時間No." + Str(Kstep)
            Lab4Buf = Stxt + "    時間" + Str(TimeNew)
        Else
            Stxt = "角度No." + Str(Kstep)
            Lab4Buf = Stxt + "    角度" + Str(AngleN)
        End If
        Label1.Text = Title + vbCrLf + LabBuf + Space(7) + Lab4Buf

        ' Rotations (KindRot 1) and undo (Kbackward -1) redraw without adding a history entry.
        ' Every other render writes the current state into slot Nstore.
        If KindRot = 0 And Kbackward = 0 Then
            ' Once Nstore reaches 9, slots 1 to 8 move down one place, the oldest snapshot is
            ' dropped and the new state goes into slot 8.
            If Nstore > 8 Then
                Nstore = 8
                For k1 = 1 To Nstore
                    km1 = k1 - 1
                    For kj = 1 To Nelem
                        KdrawStore(km1, kj) = KdrawStore(k1, kj)
                    Next
                    KE1Store(km1) = KE1Store(k1)
                    KE2Store(km1) = KE2Store(k1)
                    KdispEStore(km1) = KdispEStore(k1)
                    KdispPStore(km1) = KdispPStore(k1)
                    KMDragStore(km1) = KMDragStore(k1)
                    KsizeStore(km1) = KsizeStore(k1)
                    KstdispStore(km1) = KstdispStore(k1)
                    DispFStore(km1) = DispFStore(k1)
                    DistFStore(km1) = DistFStore(k1)
                    HFactStore(km1) = HFactStore(k1)
                Next
            End If
            ' Only the flags of elements KE1 to KE2 are stored. Button6_Click restores exactly
            ' that range.
            For kj = KE1 To KE2
                KdrawStore(Nstore, kj) = KdrawElem(kj)
            Next
            KE1Store(Nstore) = KE1
            KE2Store(Nstore) = KE2
            KdispEStore(Nstore) = KdispENum
            KdispPStore(Nstore) = KdispPNum
            KMDragStore(Nstore) = KmouseDrag
            KsizeStore(Nstore) = KnumSize
            KstdispStore(Nstore) = KstressDisp
            DispFStore(Nstore) = DispFactor
            DistFStore(Nstore) = DistFactor
            HFactStore(Nstore) = HFactor
        End If
        ' These one-shot flags are cleared so the next render recomputes only if something sets
        ' them again.
        KparamChange = 0
        KindRot = 0
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Draws the zoom frame between Xmouse(1..2) and Ymouse(1..2) as a dashed reversible frame,
    ''' with corners ordered so the width and height are not negative.
    ''' </summary>
    Private Sub DrawFocusRect2()
        Dim rect1 As New Rectangle
        Dim ma As New Point
        Dim mb As New Point
        '
        If Xmouse(1) <= Xmouse(2) Then
            ma.X = CInt(Xmouse(1))
            mb.X = CInt(Xmouse(2))
        Else
            ma.X = CInt(Xmouse(2))
            mb.X = CInt(Xmouse(1))
        End If
        If Ymouse(1) <= Ymouse(2) Then
            ma.Y = CInt(Ymouse(1))
            mb.Y = CInt(Ymouse(2))
        Else
            ma.Y = CInt(Ymouse(2))
            mb.Y = CInt(Ymouse(1))
        End If
        ' DrawReversibleFrame works in screen coordinates, so the corners are converted from
        ' picture box coordinates.
        ma = PictureBox1.PointToScreen(ma)
        mb = PictureBox1.PointToScreen(mb)
        rect1.X = ma.X
        rect1.Y = ma.Y
        rect1.Width = mb.X - ma.X
        rect1.Height = mb.Y - ma.Y
        ' A reversible frame inverts the pixels, so drawing the same rectangle twice erases it.
        ' PictureBox1_MouseMove relies on this to remove the previous frame.
        ControlPaint.DrawReversibleFrame(rect1, Color.DarkGray, FrameStyle.Dashed)
    End Sub
    '
    Private Sub InitDrawExe()
        ' Shows PicImage in the picture box, renders a full frame into it, and then resets wheel
        ' zoom and pan so the bitmap is shown 1:1 at the origin.
        PictureBox1.Image = PicImage
        Dim ngr As Graphics = Graphics.FromImage(PictureBox1.Image)
        ngr.Clear(Color.White)
        Call DrawExecute(ngr)
        DrawRatio = 1
        ' Later renders keep the model orientation unless a handler sets InitFlag back to 0.
        InitFlag = 2
        Xmove = 0 : Ymove = 0
        ngr.Dispose()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Draws every element in KEorder order as a line between its projected ends, with optional
    ''' node numbers and element numbers, each with a white 1 px halo. Unlike DispDraw it does not
    ''' check KdrawElem.
    ''' </summary>
    Private Sub InitialDraw(ByVal gr As Graphics)
        Dim Stx As String
        Dim ii, j, km1, km2 As Integer
        Dim x(2), y(2), Xdtxt, Ydtxt, Xdt, Ydt As Single
        '
        If KnumSize < 1 Then KnumSize = 8
        ' Element numbers use a bold font 1.2 times the node-number size. Example: KnumSize 8
        ' gives CInt(10.1) = 10.
        KnumSb = CInt(KnumSize * 1.2 + 0.5)
        Dim ft1 As New Font("ＭＳ ゴシック", KnumSize) '本番    
        Dim ft2 As New Font("ＭＳ ゴシック", KnumSb, FontStyle.Bold)
        Dim col1 As Color
        Dim pen1 As New Pen(Color.Black, 2)
        For ii = 1 To NEdraw
            j = KEorder(ii)
            For km1 = 1 To 2
                km2 = NNelem(j, km1)
                Xdtxt = Xscreen(km2)
                Ydtxt = Yscreen(km2)
                XYCalc(Xdtxt, Ydtxt)
                x(km1) = Xdtxt
                y(km1) = Ydtxt
                If KdispPNum > 0 Then
                    Stx = LTrim(Str(km2))
                    Xdt = Xdtxt - 1 : Ydt = Ydtxt
                    gr.DrawString(Stx, ft1, Brushes.White, Xdt, Ydt)
                    Xdt = Xdtxt + 1
                    gr.DrawString(Stx, ft1, Brushes.White, Xdt, Ydt)
                    Xdt = Xdtxt : Ydt = Ydtxt - 1
                    gr.DrawString(Stx, ft1, Brushes.White, Xdt, Ydt)
                    Ydt = Ydtxt + 1
                    gr.DrawString(Stx, ft1, Brushes.White, Xdt, Ydt)
                    gr.DrawString(Stx, ft1, Brushes.Black, Xdtxt, Ydtxt)
                End If
            Next
            ' With MultiColor set, the pen takes the colour of each element's material. Otherwise
            ' every line stays black at 2 px.
            If MultiColor > 0 Then
                Call ColorSet(NumMat(j), col1)
                pen1.Color = col1
            End If
            gr.DrawLine(pen1, x(1), y(1), x(2), y(2))
            ' The element number is placed at the midpoint of the projected line.
            If KdispENum > 0 Then
                Xdtxt = 0.5 * (x(1) + x(2))
                Ydtxt = 0.5 * (y(1) + y(2))
                '
                Stx = LTrim(Str(j))
                Xdt = Xdtxt - 1 : Ydt = Ydtxt
                gr.DrawString(Stx, ft2, Brushes.White, Xdt, Ydt)
                Xdt = Xdtxt + 1
                gr.DrawString(Stx, ft2, Brushes.White, Xdt, Ydt)
                Xdt = Xdtxt : Ydt = Ydtxt - 1
                gr.DrawString(Stx, ft2, Brushes.White, Xdt, Ydt)
                Ydt = Ydtxt + 1
                gr.DrawString(Stx, ft2, Brushes.White, Xdt, Ydt)
                gr.DrawString(Stx, ft2, Brushes.Black, Xdtxt, Ydtxt)
            End If
        Next
        ft1.Dispose()
        ft2.Dispose()
        pen1.Dispose()
    End Sub
    ''' <summary>
    ''' Copies the current parameters and display flags into the text boxes and check boxes. It is
    ''' the reverse of ParamInp.
    ''' </summary>
    Private Sub ParamDisp()
        TextDispAll()
        If KstressDisp = 0 Then
            CheckBox1.Checked = False
        Else
            CheckBox1.Checked = True
        End If
        If KdispENum = 0 Then
            CheckBox2.Checked = False
        Else
            CheckBox2.Checked = True
        End If
        If KdispPNum = 0 Then
            CheckBox3.Checked = False
        Else
            CheckBox3.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Reads the text boxes and check boxes back into the parameters and flags. It runs at the
    ''' start of every DrawExecute, so the controls always win over values set earlier in code.
    ''' </summary>
    Private Sub ParamInp()
        Call TextInputAll()
        If CheckBox1.Checked Then
            KstressDisp = 1
        Else
            KstressDisp = 0
        End If
        If CheckBox2.Checked Then
            KdispENum = 1
        Else
            KdispENum = 0
        End If
        If CheckBox3.Checked Then
            KdispPNum = 1
        Else
            KdispPNum = 0
        End If
    End Sub
    ''' <summary>
    ''' Re-renders the bitmap without changing the view, then paints it straight onto the control
    ''' with the current DrawRatio and Xmove/Ymove. Zoom and pan are kept, unlike InitDrawExe.
    ''' </summary>
    Private Sub ReDrawExe()
        Dim ngr As Graphics = Graphics.FromImage(PictureBox1.Image) 'キャンバスオブジェクト生成
        Dim cgr As Graphics
        Dim Wx, Hy As Integer
        '
        ngr.Clear(Color.White)
        Call DrawExecute(ngr)
        ngr.Dispose()
        cgr = PictureBox1.CreateGraphics '描画対象なるGraphicsオブジェクト生成
        ' The painted size is the bitmap size times DrawRatio. Example: 600x450 at DrawRatio 1.1
        ' is painted at 660x495.
        Wx = CInt(DrawRatio * PicImage.Width)
        Hy = CInt(DrawRatio * PicImage.Height)
        cgr.Clear(Color.White)
        cgr.DrawImage(PicImage, Xmove, Ymove, Wx, Hy)
        cgr.Dispose()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Writes the distance, height, label size and circle factors into their text boxes.
    ''' </summary>
    Private Sub TextDispAll()
        TextBox1.Text = LTrim(Str(DistFactor))
        TextBox2.Text = LTrim(Str(HFactor))
        TextBox5.Text = LTrim(Str(KnumSize))
        TextBox6.Text = LTrim(Str(DispFactor))

    End Sub
    ''' <summary>
    ''' Parses the four text boxes and flags any change that needs re-projection. A label size below
    ''' 1 falls back to 8 in the drawing routines.
    ''' </summary>
    Private Sub TextInputAll()
        Dim Dp(3) As Single
        Dim j As Integer
        Dim s1 As Single
        '
        If InitFlag > 0 Then
            Dp(1) = DistFactor : Dp(2) = HFactor
            Dp(3) = DispFactor
        End If
        ' Val reads a leading number and ignores the rest of the text.
        DistFactor = Val(TextBox1.Text)
        HFactor = Val(TextBox2.Text)
        KnumSize = Val(TextBox5.Text)
        DispFactor = Val(TextBox6.Text)
        If InitFlag > 0 Then
            For j = 1 To 3
                Select Case j
                    Case 1
                        s1 = DistFactor
                    Case 2
                        s1 = HFactor
                    Case Else
                        s1 = DispFactor
                End Select
                ' Any changed distance, height or circle factor sets KparamChange to 1.
                If s1 <> Dp(j) Then
                    KparamChange = 1
                    ' A changed circle factor also resets the view to a fresh, recentred
                    ' orientation with ZRotate 30.
                    If j = 3 Then
                        InitFlag = 0
                        ZRotate = 30
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Printing goes through PrintDocument1, whose page is laid out in PrintDocument1_PrintPage.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        PrintDocument1.Print()
        Application.DoEvents()
    End Sub
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Shows all elements again in a fresh, recentred view as a new undo step.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim ii As Integer
        '
        KE1 = 1 : KE2 = Nelem
        For ii = 1 To Nelem
            KdrawElem(ii) = 1
        Next
        ' Incrementing first makes DrawExecute store this view in the next history slot.
        Nstore = Nstore + 1
        InitFlag = 0
        KmouseDrag = 0 : KindRot = 0
        KparamChange = 1 : ZRotate = 30
        Call InitDrawExe()
    End Sub
    ''' <summary>
    ''' Re-renders with the current orientation and parameters as a new undo step, with no extra Z
    ''' rotation.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        InitFlag = 2
        ZRotate = 0
        Nstore = Nstore + 1
        KmouseDrag = 0
        Call InitDrawExe()
    End Sub
    ''' <summary>
    ''' Puts the default factors into the text boxes and sets the change flags, but does not redraw.
    ''' The next render picks up both.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim Dp(3) As Single
        Dim j As Integer
        Dim s1 As Single
        '
        If InitFlag > 0 Then
            Dp(1) = DistFactor : Dp(2) = HFactor
            Dp(3) = DispFactor
        End If
        DistFactor = 3
        HFactor = 2
        KnumSize = 8
        DispFactor = 1
        Call TextDispAll()
        For j = 1 To 3
            Select Case j
                Case 1
                    s1 = DistFactor
                Case 2
                    s1 = HFactor
                Case Else
                    s1 = DispFactor
            End Select
            If s1 <> Dp(j) Then
                KparamChange = 1
                If j = 3 Then
                    InitFlag = 0
                    ZRotate = 30
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Undo: steps back one history slot, restores its parameters and element flags, and redraws
    ''' without storing a new snapshot. Nothing happens at slot 0.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim ii, j, km1 As Integer
        '
        If Nstore > 0 Then
            Kbackward = -1
            ' The drag flag is read from the slot being left, before Nstore is decremented. It
            ' decides whether the restored view is recentred.
            km1 = KMDragStore(Nstore)
            Nstore = Nstore - 1
            KE1 = KE1Store(Nstore)
            KE2 = KE2Store(Nstore)
            KdispENum = KdispEStore(Nstore)
            KdispPNum = KdispPStore(Nstore)
            KnumSize = KsizeStore(Nstore)
            KstressDisp = KstdispStore(Nstore)
            DispFactor = DispFStore(Nstore)
            DistFactor = DistFStore(Nstore)
            HFactor = HFactStore(Nstore)
            Call ParamDisp()
            For j = KE1 To KE2
                KdrawElem(j) = KdrawStore(Nstore, j)
            Next
            KmouseDrag = 0 : KindRot = 0
            ' Leaving a frame-zoom state needs a fresh, recentred view. Otherwise the current
            ' orientation is kept.
            If km1 > 0 Then
                InitFlag = 0
                ZRotate = 30
            Else
                InitFlag = 2
                ZRotate = 0
            End If
            KparamChange = 1
            Call InitDrawExe()
            ' Cleared after the redraw, so the history push in DrawExecute was skipped only for
            ' this undo.
            Kbackward = 0
        End If
    End Sub
    ''' <summary>
    ''' Switches between a window filling the working area, where the picture box takes the client
    ''' area minus 176 by 160 px, and a fixed 792x651 window with a 600x450 picture box. It then
    ''' rebuilds the bitmap and redraws.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        Call OptFileOut()
        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 160)
        Else
            SetDesktopBounds(0, 0, 792, 651)
            PictureBox1.Size = New Size(600, 450)
        End If
        InitFlag = 2
        KmouseDrag = 0
        ' KindRot 1 keeps this layout change out of the undo history.
        KindRot = 1
        KparamChange = 1
        ZRotate = 0
        Call DrawAreaSet()
        '
        PicImage.Dispose()
        ' The bitmap must match the new picture box size before InitDrawExe assigns it.
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call InitDrawExe()
    End Sub
    ''' <summary>
    ''' Resets the orientation to a recentred view with ZRotate 30, without adding an undo step.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
        ZRotate = 30
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        Call InitDrawExe()
    End Sub
    ''' <summary>
    ''' Left button with Shift starts a rotation gesture, left button alone starts a zoom frame, and
    ''' the middle button starts a pan. Presses on the picture box edge or outside it are ignored.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        If e.Button = MouseButtons.Left Then
            ' Both corners start at the press point, so the drag vector is zero until the mouse
            ' moves.
            If KeyShift > 0 Then
                If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xmb = e.X : Ymb = e.Y
                    Xmouse(1) = Xmb : Ymouse(1) = Ymb
                    Xmouse(2) = Xmb : Ymouse(2) = Ymb
                End If
            Else
                ' KmouseDrag 1 marks a frame in progress whose frame has not yet been drawn.
                If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xmb = e.X : Ymb = e.Y
                    Xmouse(1) = Xmb : Ymouse(1) = Ymb
                    Xms = Xmb : Yms = Ymb
                    KmouseDrag = 1
                End If
            End If
        ElseIf e.Button = MouseButtons.Middle Then
            If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                Xm0 = e.X : Ym0 = e.Y
                ' A release without a move past the dead zone then pans by nothing.
                Xm1 = e.X : Ym1 = e.Y
            End If
        End If
    End Sub
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Select()
    End Sub
    ''' <summary>
    ''' Tracks the three drag gestures. A Shift-drag only records its end point, a zoom drag redraws
    ''' its reversible frame, and a middle-button drag repaints the shifted bitmap.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseMove
        Dim Ts, MArea, Wx, Hy As Integer
        Dim Xd, Yd As Single
        '
        If e.Button = MouseButtons.Left Then
            If KeyShift > 0 Then
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X : Ymb = e.Y
                        Xmouse(2) = Xmb : Ymouse(2) = Ymb
                    End If
                End If
            Else
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        ' The previous frame is drawn again to erase it before Xmouse is
                        ' overwritten. Reordering these lines would leave stale frames on screen.
                        If KmouseDrag > 1 Then
                            Call DrawFocusRect2() : KmouseDrag = 1
                        End If
                        Xmb = e.X : Ymb = e.Y
                        Xmouse(1) = Xms : Ymouse(1) = Yms
                        Xmouse(2) = Xmb : Ymouse(2) = Ymb
                        ' The frame runs from the press point to the cursor, with the corners
                        ' ordered so Xmouse(1) <= Xmouse(2) and Ymouse(1) <= Ymouse(2).
                        If Xmouse(1) > Xmouse(2) Then
                            Ts = Xmouse(1) : Xmouse(1) = Xmouse(2) : Xmouse(2) = Ts
                        End If
                        If Ymouse(1) > Ymouse(2) Then
                            Ts = Ymouse(1) : Ymouse(1) = Ymouse(2) : Ymouse(2) = Ts
                        End If
                        XYfocus.X = Xmouse(1) : XYfocus.Y = Ymouse(1)
                        XYfocus.Width = Xmouse(2) - Xmouse(1)
                        XYfocus.Height = Ymouse(2) - Ymouse(1)
                        Call DrawFocusRect2()
                        KmouseDrag = 2
                    End If
                End If
            End If
        ElseIf e.Button = MouseButtons.Middle Then
            ' The pan ignores motion within 5 px of the press point and of the last accepted
            ' position, which limits repaints.
            MArea = 5
            If Math.Abs(e.X - Xm0) > MArea Or Math.Abs(e.Y - Ym0) > MArea Then
                If Math.Abs(e.X - Xm1) > MArea Or Math.Abs(e.Y - Ym1) > MArea Then
                    If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xm1 = e.X : Ym1 = e.Y
                        ' The pan is shown but not committed. Example: Xmove 0, press at x=100 and
                        ' cursor at 130 paint the image at x=30, and Xmove changes only on
                        ' release.
                        Xd = Xmove + Xm1 - Xm0
                        Yd = Ymove + Ym1 - Ym0
                        Dim cgr As Graphics = PictureBox1.CreateGraphics '描画対象なるGraphicsオブジェクト生成
                        Wx = CInt(DrawRatio * PicImage.Width)
                        Hy = CInt(DrawRatio * PicImage.Height)
                        cgr.Clear(Color.White)
                        cgr.DrawImage(PicImage, Xd, Yd, Wx, Hy)
                        cgr.Dispose()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Completes a gesture. A Shift-drag rotates the model, a left drag asks whether to zoom into
    ''' the framed elements, and a middle release commits the pan offset.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseUp
        Dim Lbuf(4, 4) As Single
        Dim Xmsum As Single
        Dim i, Ts As Integer
        Dim cgr As Graphics = PictureBox1.CreateGraphics
        If e.Button = MouseButtons.Left Then
            If KeyShift > 0 Then
                KindRot = 1 : InitFlag = 2
                Dim ixc As Integer = CInt(Xmouse(2) - Xmouse(1)) 'うその値となる
                Dim iyc As Integer = CInt(Ymouse(2) - Ymouse(1))
                ' Drags of 50 px or less in both directions do nothing, apart from leaving KindRot
                ' 1 and InitFlag 2 set.
                If Math.Abs(ixc) > 50 Or Math.Abs(iyc) > 50 Then
                    Dim Lkx1 As Single = 0.2 * PictureBox1.Width
                    Dim Lkx2 As Single = 0.8 * PictureBox1.Width
                    Dim Lky1 As Single = 0.2 * PictureBox1.Height
                    Dim Lky2 As Single = 0.8 * PictureBox1.Height
                    ' A drag whose start and end both lie in the top or bottom 20 % band uses its
                    ' horizontal length for the third angle argument. Example: 100 px gives st1 =
                    ' 6.
                    If (Ymouse(1) < Lky1 And Ymouse(2) < Lky1) Or
                      (Ymouse(1) > Lky2 And Ymouse(2) > Lky2) Then
                        Dim st1 As Single = 3 * ixc / 50
                        TmatrixCalD(0, 0, st1, TransMat)
                        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                    ElseIf (Xmouse(1) < Lkx1 And Xmouse(2) < Lkx1) Or
                        (Xmouse(1) > Lkx2 And Xmouse(2) > Lkx2) Then
                        Dim st2 As Single = 3 * iyc / 50
                        TmatrixCalD(st2, 0, 0, TransMat)
                        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                    Else
                        ' A drag in the middle area picks a quadrant from its midpoint, by
                        ' comparing the coordinate sums with the width and height: 2 upper-left, 1
                        ' upper-right, 3 lower-left, 4 lower-right, with screen y pointing down.
                        Xmsum = Xmouse(1) + Xmouse(2)
                        Dim Kpos As Integer
                        If Ymouse(1) + Ymouse(2) < PictureBox1.Height Then
                            If Xmsum < PictureBox1.Width Then
                                Kpos = 2
                            Else
                                Kpos = 1
                            End If
                        Else
                            If Xmsum < PictureBox1.Width Then
                                Kpos = 3
                            Else
                                Kpos = 4
                            End If
                        End If
                        Dim Z1 As Single
                        ' RotateCalc returns the angle Z1 and can change Kpos. The model is
                        ' rotated only while Kpos stays positive.
                        Call RotateCalc(Kpos, Z1)
                        If Kpos > 0 Then
                            ' EyeAngle is the viewing elevation in degrees. Example: Eyeh 20 and
                            ' Rlenmodel 30 give about 33.7.
                            EyeAngle = Math.Atan(Eyeh / Rlenmodel) * 180 / CSng(Math.PI)
                            ' The rotation by Z1 is wrapped between a tilt of 90 - EyeAngle and
                            ' the reverse tilt, combined with TmatMulti, before ModelTrans applies
                            ' it.
                            TmatrixCalE(90 - EyeAngle, 0, 0, TransMat)
                            TmatrixCalD(0, 0, Z1, Lbuf)
                            TmatMulti(TransMat, Lbuf)
                            TmatrixCalE(EyeAngle - 90, 0, 0, TransMat)
                            TmatMulti(Lbuf, TransMat)
                            Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        End If
                    End If
                    ' KparamChange 2 re-projects without resetting Eyeh, which the rotation was
                    ' just computed with.
                    KparamChange = 2
                    InitDrawExe()
                    ' The corners are collapsed so the old drag vector does not carry over.
                    Xmouse(1) = Xmouse(2)
                    Ymouse(1) = Ymouse(2)
                End If
            Else
                Dim Kpe1, Kpe2 As Integer : Kpe1 = 0
                KindRot = 0
                Call DrawFocusRect(cgr)
                Dim x1, y1, x2, y2 As Single
                x1 = Xmouse(1) : y1 = Ymouse(1)
                x2 = Xmouse(2) : y2 = Ymouse(2)
                If e.Button = MouseButtons.Left Then
                    Ts = MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大")
                    If Ts = MsgBoxResult.Yes Then
                        ' Frame corners are converted from control pixels back to bitmap pixels by
                        ' undoing pan and zoom. Example: DrawRatio 2, Xmove -100 and x1 300 give
                        ' (300 + 100) / 2 = 200.
                        Xmouse(1) = (x1 - Xmove) / DrawRatio : Ymouse(1) = (y1 - Ymove) / DrawRatio
                        Xmouse(2) = (x2 - Xmove) / DrawRatio : Ymouse(2) = (y2 - Ymove) / DrawRatio
                        Call MouseCalc()
                        Kpe1 = KE1 : Kpe2 = KE2
                        ' The current element range and flags are saved so they can be restored if
                        ' the search finds nothing.
                        Dim Kdraw2(Nelem) As Integer
                        For i = Kpe1 To Kpe2
                            Kdraw2(i) = KdrawElem(i)
                        Next
                        Call ElemSearch(KE1, KE2, Xscreen, Yscreen)
                        ' ElemSearch signals an empty result with KE1 below 1, so the previous
                        ' range and flags are put back.
                        If KE1 < 1 Then
                            MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
                            KE1 = Kpe1 : KE2 = Kpe2
                            For i = Kpe1 To Kpe2
                                KdrawElem(i) = Kdraw2(i)
                            Next
                            Kpe1 = 0
                        Else
                            Kpe1 = 1
                        End If
                    End If
                End If
                ' A declined or failed zoom re-renders in place, keeping the current zoom and pan.
                If Kpe1 = 0 Then
                    Call ReDrawExe()
                Else
                    ' A successful zoom becomes a new undo step. KmouseDrag 1 makes DrawExecute
                    ' skip recentring and is stored in KMDragStore for undo.
                    Nstore = Nstore + 1
                    KmouseDrag = 1
                    InitFlag = 0
                    KparamChange = 1
                    PicImage.Dispose()
                    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                    Call InitDrawExe()
                End If
                KmouseDrag = 0
            End If
        ElseIf e.Button = MouseButtons.Middle Then
            KindRot = 0
            ' The pan is committed using the last accepted position. A release that never left the
            ' dead zone adds nothing.
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0
        End If
        cgr.Dispose()
    End Sub
    ''' <summary>
    ''' Scales the existing bitmap by 1.1 per notch up or 0.9 per notch down about the cursor,
    ''' without re-rendering.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        'e.X, e.Y : ホイールを操作した位置　
        Dim Wx, Hy As Integer
        '
        If e.Delta <> 0 Then
            ' The cursor's offset from the image origin in control pixels, which the new origin
            ' scales so the point under the cursor stays put.
            Dim ex0 As Integer = CInt(e.X - Xmove) 'うその値となる
            Dim ey0 As Integer = CInt(e.Y - Ymove)
            ' ホイールの回転方向により描画率＆位置を再設定
            Dim cgr As Graphics = PictureBox1.CreateGraphics 'キャンバスオブジェクト生成
            Dim ScaleStep As Single
            If e.Delta > 0 Then
                ScaleStep = 1.1
            Else
                ScaleStep = 0.9
            End If
            DrawRatio = ScaleStep * DrawRatio
            ' Example: Xmove 0, DrawRatio 1 and e.X 200 scrolled up give DrawRatio 1.1 and Xmove =
            ' 200 - 1.1*200 = -20.
            Xmove = e.X - ScaleStep * ex0
            Ymove = e.Y - ScaleStep * ey0
            ' 描画
            Wx = CInt(DrawRatio * PicImage.Width)
            Hy = CInt(DrawRatio * PicImage.Height)
            cgr.Clear(Color.White)
            cgr.DrawImage(PicImage, Xmove, Ymove, Wx, Hy)
            '
            cgr.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Prints the title, the two caption lines, the distance and height factors and DispRatio, with
    ''' the current bitmap scaled into a 600x450 area below them.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim gr As Graphics = e.Graphics
        Dim Stxt As String
        Dim f3 As New Font("ＭＳ ゴシック", 12) 'タイトル用
        Dim f4 As New Font("ＭＳ ゴシック", 10) 'データ用    
        Dim sb3 As Brush = New SolidBrush(Color.Black)
        gr.DrawString(Title, f3, sb3, 20, 20)
        gr.DrawString(LabBuf, f4, sb3, 20, 40)
        gr.DrawString(Lab4Buf, f4, sb3, 20, 60)
        Stxt = "    視点とモデルの距離倍率＝"
        Stxt = Stxt + Str(DistFactor)
        gr.DrawString(Stxt, f4, sb3, 20, 80)
        Stxt = "    視点の高さ倍率＝"
        Stxt = Stxt + Str(HFactor)
        gr.DrawString(Stxt, f4, sb3, 20, 100)
        Stxt = "変位作画の倍率" + Str(DispRatio)
        gr.DrawString(Stxt, f4, sb3, 20, 120)
        gr.DrawImage(PictureBox1.Image, 20, 140, 600, 450)
    End Sub
    ''' <summary>
    ''' KeyShift selects the rotation gesture for the left mouse button. Releasing any key clears
    ''' it.
    ''' </summary>
    Private Sub Bars3VRPos3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If (e.Modifiers And Keys.Shift) = Keys.Shift Then
            KeyShift = 1
        End If
    End Sub

    Private Sub Bars3VRPos3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        KeyShift = 0
    End Sub

    ''' <summary>
    ''' Prepares the form in dependency order: Kelem is sized before the file is read, window and
    ''' picture box sizes are set before DrawAreaSet and the bitmap are created, and the history is
    ''' emptied before the first render becomes slot 0.
    ''' </summary>
    Private Sub Bars3VRPos3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ii, kx1 As Integer
        ReDim Xmouse(2), Ymouse(2)
        ReDim Kelem(Npoint)
        '
        Call CfileInput2U(Fy2)
        '
        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 160)
        Else
            SetDesktopBounds(0, 0, 792, 651)
            PictureBox1.Size = New Size(600, 450)
        End If
        Label1.Text = Title
        ' Labels 12 to 14 are hidden only for Kvalue 5.
        If Kvalue = 5 Then
            Label12.Visible = False
            Label13.Visible = False
            Label14.Visible = False
        Else
            Label12.Visible = True
            Label13.Visible = True
            Label14.Visible = True
        End If
        Rlenmax = 0
        ' Default factors are applied only if DistFactor is still 0. The circle factor always
        ' starts at 1.
        If DistFactor = 0 Then
            DistFactor = 3
            HFactor = 2
        End If
        DispFactor = 1
        Call ParamDisp()
        ReDim KdrawStore(8, Nelem)
        Nstore = 0
        Call DispRateSet(DispRatio, Tdisp)
        TextBox3.Text = Str(DispRatio)
        ' The arrays Xnew, Ynew and Znew are sized to the node count before AxisSet is called with
        ' Tdisp.
        ReDim Xnew(Npoint), Ynew(Npoint), Znew(Npoint)
        Call AxisSet(Tdisp)
        '
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30
        Call DrawAreaSet()
        '
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        ' The first render uses InitFlag 0 and ZRotate 30 for a recentred view and stores it in
        ' history slot 0.
        Call InitDrawExe()
    End Sub
    ''' <summary>
    ''' After the first render, enforces a minimum window of 792x651, resizes the picture box and
    ''' bitmap, and re-renders with the current orientation at 1:1 zoom.
    ''' </summary>
    Private Sub Bars3VRPos3_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        If InitFlag > 0 Then
            If Me.Width < 792 Then Me.Width = 792
            If Me.Height < 651 Then Me.Height = 651

            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 160)
            InitFlag = 2
            KparamChange = 1
            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
            Call DrawAreaSet()
            gr.Clear(Color.White)
            ' Nstore is not incremented and KindRot is 0, so this render overwrites the current
            ' history slot.
            Call DrawExecute(gr)
            DrawRatio = 1
            Xmove = 0 : Ymove = 0
            gr.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Opens a MouseShift window without blocking this form.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button9.Click
        Dim f1 As New MouseShift
        f1.Show()
    End Sub
    ''' <summary>
    ''' Applies the displacement ratio typed in TextBox3 through AxisSet, then redraws a recentred
    ''' view. Nstore is not incremented, so the result replaces the current history slot.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button10.Click
        DispRatio = Val(TextBox3.Text)
        Call AxisSet(Tdisp)
        '
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30
        KmousePoint = 0
        Call InitDrawExe()
    End Sub
End Class
