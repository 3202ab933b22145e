' Supports a banded vibration-response solver on a form. It chooses a node numbering with a small
' bandwidth and deletes removed degrees of freedom from the packed stiffness and mass arrays. It
' then sets sinusoidal excitation values and writes results to a text file. PnumImproveNew fills
' Kcomp and KRcomp. MatrixReduct turns these into Lcomp, which maps each original degree of
' freedom to its compressed equation number or 0 when removed. LoadVibSet2, MmatSet and ResFile2
' reach equations through Lcomp, so MatrixReduct must run before them. ResFile1U opens SwK and
' writes the header, and ResFile2 appends one block per step.
Option Strict Off
Option Explicit On
Partial Public Class Bars3VRCal3
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Each active component (JLoadVib &gt; 0) takes the next DataFreq row: column 1 is the
	''' amplitude and column 2 a phase in degrees. kind 0 stores a force in TfD. Any other kind
	''' stores the acceleration of a pure sine and its once- and twice-integrated velocity and
	''' displacement. Components whose Lcomp is 0 receive nothing.
	''' </summary>
	Private Sub LoadVibSet2(ByVal kind As Integer, ByVal istep As Integer)
		
		Dim i, j, k, m As Integer
		Dim l As Integer
		Dim NvarX As Integer
		Dim Rfreq, ph, COSj, SINj As Single
		Dim Deg2Rad As Single
		
		Rfreq = 2 * PI * FreqLVib
		If istep < NdivCyc Then
			' Example: NdivCyc 8 and istep 2 give ph = pi/2; istep of NdivCyc or more uses phase
			' 0, the same as step 0.
			ph = 2 * PI * istep / NdivCyc
		Else
			ph = 0
		End If
		Deg2Rad = PI / 180
		l = 0
		For j = 1 To NPvib
			' Ntype below 3 gives every node Ndim variables; otherwise per-node offsets LrD and
			' counts NvarPD are used.
			If Ntype < 3 Then
				i = Ndim * (KPvib(j) - 1)
				NvarX = Ndim
			Else
				k = KPvib(j)
				i = LrD(k) - 1
				NvarX = NvarPD(k)
			End If
			
			For k = 1 To NvarX
				If JLoadVib(j, k) > 0 Then
					' l runs across all nodes, so DataFreq rows must follow node order, then
					' component order of the active flags.
					l = l + 1
					SINj = Math.Sin(ph + Deg2Rad * DataFreq(l, 2))
					COSj = Math.Cos(ph + Deg2Rad * DataFreq(l, 2))
					FLoadVibX(j, k) = DataFreq(l, 1) * SINj
					m = Lcomp(i + k)
					If m > 0 Then
						'Ｆ外力
						If kind = 0 Then
							TfD(m) = FLoadVibX(j, k)
						Else
							'加速度
							Accel2(m) = DataFreq(l, 1) * SINj
							'速度
							Vel2(m) = -DataFreq(l, 1) * COSj / Rfreq
							'変位
							Disp2(m) = -DataFreq(l, 1) * SINj / (Rfreq * Rfreq)
						End If
					End If
				End If
			Next k
		Next j
	End Sub
	
	
	''' <summary>
	''' Only raises RMmax, RKmax and Cmax from their current values and never resets them. Cmatb is
	''' checked only when KindVEqua &gt; 0.
	''' </summary>
	Private Sub MatMaxCalc()
		
		Dim i, j As Integer
		
		For i = 1 To Norder
			j = Idiag(i)
			If RMmatb(j) > RMmax Then
				RMmax = RMmatb(j)
			End If
			If RKmatb(j) > RKmax Then
				RKmax = RKmatb(j)
			End If
			If KindVEqua > 0 Then
				If Cmatb(j) > Cmax Then
					Cmax = Cmatb(j)
				End If
			End If
		Next 
	End Sub
	''' <summary>
	''' Builds Lcomp from the renumbering, then deletes every degree of freedom whose Nodemb is 0.
	''' For each one, later equation numbers shift down, row entries are squeezed out of later
	''' columns, its own column is removed, and NumEff and Idiag shrink. Finally it flags excited
	''' equations and, for KAnal 1, KcheckP.
	''' </summary>
	Private Sub MatrixReduct()
		
		Dim i, j, k, l, m, p As Integer
		Dim balLR As Integer
		Dim kp, kr As Integer
		Dim NR As Integer
		Dim NumPREV As Integer
		Dim NvarX As Integer
		
		ReDim Lcomp(Nall)
		For kp = 1 To Npoint
			If Ntype < 3 Then
				balLR = Ndim * (kp - 1)
				kr = Ndim * (Kcomp(kp) - 1)
				NvarX = Ndim
			Else
				balLR = LrD(kp) - 1
				kr = Lr(kp) - 1
				NvarX = NvarPD(kp)
			End If
			
			For j = 1 To NvarX
				balLR = balLR + 1
				kr = kr + 1
				' Example: with Ndim 3 and node 2 renumbered to 5, dofs 4 to 6 map to equations 13
				' to 15.
				Lcomp(balLR) = kr
			Next j
		Next kp
		NumPREV = Nall
		k = 0
		For i = 1 To Nall
            If Nodemb(i) <> 0 Then
				GoTo NextStep
			End If
			
			kp = Lcomp(i)
			For j = 1 To Nall
                ' Keeps equation numbers contiguous once equation kp disappears.
                If Lcomp(j) <= kp Then GoTo NextJ1
				Lcomp(j) = Lcomp(j) - 1
NextJ1: Next j
			Lcomp(i) = 0
			
			' Only columns within Mband of kp can hold a row-kp entry, and the count is capped at
			' the current number of equations.
			NR = kp + Mband - 1
			If NR > NumPREV Then
				NR = NumPREV
			End If
			
			For j = NR To kp + 1 Step -1
				kr = j - kp
				balLR = Idiag(j) - kr
				
                ' balLR is where row kp would sit in column j; if that is not above Idiag(j-1),
                ' column j does not reach row kp.
                If balLR <= Idiag(j - 1) Then GoTo NextJ2
				For l = balLR + 1 To NumEff
					RKmatb(l - 1) = RKmatb(l)
					RMmatb(l - 1) = RMmatb(l)
				Next l
				RKmatb(NumEff) = 0
				RMmatb(NumEff) = 0
				
				NumEff = NumEff - 1
				For p = j To NumPREV
					Idiag(p) = Idiag(p) - 1
				Next p
NextJ2: Next j
			' m is the height of column kp, which is removed whole.
			m = Idiag(kp) - Idiag(kp - 1)
			
			If kp < NumPREV Then
				For l = Idiag(kp) + 1 To NumEff
					RKmatb(l - m) = RKmatb(l)
					RMmatb(l - m) = RMmatb(l)
				Next l
				For p = kp + 1 To NumPREV
					Idiag(p - 1) = Idiag(p) - m
				Next p
			End If
			
			' Clears the tail left free by the shift.
			For l = 1 To m
				RKmatb(NumEff - l + 1) = 0
				RMmatb(NumEff - l + 1) = 0
			Next l
			
			NumPREV = NumPREV - 1
			NumEff = NumEff - m
NextStep: 
		Next i
		ReDim KAccSet(Norder)
		ReDim KDispSet(Norder)
		If KindLvib = 1 Then
			For i = 1 To NPvib
				kp = KPvib(i)
				If Ntype < 3 Then
					k = Ndim * (kp - 1)
					NvarX = Ndim
				Else
					k = LrD(kp) - 1
					NvarX = NvarPD(kp)
				End If
				For j = 1 To NvarX
					If JLoadVib(i, j) > 0 Then
						KAccSet(Lcomp(k + j)) = 1
						If KAnal = 1 Then KDispSet(Lcomp(k + j)) = 1
					End If
				Next j
			Next i
		End If
		If KAnal <> 1 Then Exit Sub
		Dim ELS, MPS As Integer
		ReDim KcheckP(Norder)
		If KindLvib = 1 Then
			' For each excited node, marks every equation of both end nodes of any element that
			' touches it.
			For i = 1 To NPvib
				For j = 1 To Ndim
					If JLoadVib(i, j) > 0 Then
						For ELS = 1 To Nelem
							MPS = 0
							For k = 1 To 2
								If NNelem(ELS, k) = KPvib(i) Then
									MPS = 1
									Exit For
								End If
							Next k
							If MPS > 0 Then
								For k = 1 To 2
									kp = NNelem(ELS, k)
									If Ntype < 3 Then
										balLR = Ndim * (kp - 1)
										NvarX = Ndim
									Else
										balLR = LrD(kp) - 1
										NvarX = NvarPD(kp)
									End If
									For p = 1 To NvarX
										KcheckP(Lcomp(balLR + p)) = 1
									Next p
								Next k
							End If
						Next ELS
					End If
				Next j
			Next i
		End If
	End Sub
	''' <summary>
	''' Expects nsort already ordered by work. For each run of equal work values, it sorts the run
	''' by coordinate kbuf(2), then sorts equal sub-runs by kbuf(3). LL holds positions relative to
	''' the run start, and ShellSortStd must return LL reordered with the keys.
	''' </summary>
	Private Sub MiniSort2(ByVal kbuf() As Integer, ByRef nsort() As Integer, ByVal work() As Single, ByVal xbuf() As Single, ByVal ybuf() As Single, ByVal zbuf() As Single)
		
		
		Dim i, j, k, KBEGIN, KEND, m, l, ii, itemp As Integer
		Dim JBEGIN, JEND As Integer
		Dim ss As Single
		Dim jj(10), LL(10), nwork(10) As Integer
		Dim wx(10), wy(10) As Single
		
		i = 1
		Do
			
			' Looping while i < Npoint keeps work(i + 1) in range.
			If work(i) <> work(i + 1) Then GoTo NXTI2
			ss = work(i)
			KBEGIN = i
			For j = i + 1 To Npoint
				If ss <> work(j) Then Exit For
				KEND = j
			Next j
			m = KEND - KBEGIN + 1
			ReDim LL(m)
			ReDim wx(m)
			k = 0
			For j = KBEGIN To KEND
				k = k + 1
				LL(k) = k
				Select Case kbuf(2)
					Case 1
						wx(k) = xbuf(nsort(j))
					Case 2
						wx(k) = ybuf(nsort(j))
					Case 3
						wx(k) = zbuf(nsort(j))
				End Select
			Next j
			Call ShellSortStd(m, LL, wx)
			j = 1
			Do
				
				If wx(j) <> wx(j + 1) Then GoTo NXTJ2
				ss = wx(j)
				JBEGIN = j
				For k = j + 1 To m
					If ss <> wx(k) Then Exit For
					JEND = k
				Next k
				l = JEND - JBEGIN + 1
				ReDim nwork(l)
				ReDim wy(l)
				ReDim jj(l)
				k = 0
				For ii = JBEGIN To JEND
					k = k + 1
					jj(k) = LL(ii)
					nwork(k) = k
					' Turns a relative position back into an index into nsort.
					itemp = nsort(i + LL(ii) - 1)
					Select Case kbuf(3)
						Case 1
							wy(k) = xbuf(itemp)
						Case 2
							wy(k) = ybuf(itemp)
						Case 3
							wy(k) = zbuf(itemp)
					End Select
				Next ii
				Call ShellSortStd(l, nwork, wy)
				For ii = 1 To l
					k = JBEGIN + ii - 1
					' jj keeps the relative positions, and the sorted nwork picks them in the new
					' order.
					LL(k) = jj(nwork(ii))
				Next ii
				j = JEND + 1
				GoTo NXTJ3
NXTJ2: 
				j = j + 1
NXTJ3: 
			Loop While j < m
			' Node numbers go into LL first and are copied back afterwards, so nsort is never read
			' after being overwritten.
			For j = 1 To m
				k = i + LL(j) - 1
				LL(j) = nsort(k)
			Next j
			For j = 1 To m
				k = i + j - 1
				nsort(k) = LL(j)
			Next j
			i = KEND + 1
			GoTo NXTI3
NXTI2: 
			i = i + 1
NXTI3: 
		Loop While i < Npoint
		
	End Sub
	''' <summary>
	''' k counts only dofs with Nodemb &gt; 0, so RMmatrix is ordered by kept dofs and each value
	''' lands on its equation's Idiag entry.
	''' </summary>
	Private Sub MmatSet()
		
		Dim i, k, l As Integer
		
		k = 0
		For i = 1 To Nall
			
			If Nodemb(i) <= 0 Then GoTo NextI
			
			k = k + 1
			l = Lcomp(i)
			RMmatb(Idiag(l)) = RMmatrix(k)
NextI: 
		Next i
	End Sub
	
	
	''' <summary>
	''' Moves the current state into the previous arrays and zeroes the current arrays for the next
	''' step.
	''' </summary>
	Private Sub NewStep(ByVal nx As Integer)
		
		Dim i As Integer
		
		For i = 1 To nx
			Accel1(i) = Accel2(i)
			Disp1(i) = Disp2(i)
			Vel1(i) = Vel2(i)
			
			Accel2(i) = 0
			Disp2(i) = 0
			Vel2(i) = 0
		Next i
		
	End Sub
	
	
	''' <summary>
	''' Every node gets 3 variables, and both end nodes of any element with KindElem above 1 get 6;
	''' NvarPSet2 does the same for a given numbering.
	''' </summary>
	Private Sub NvarPSet()
		
		Dim i, j, k As Integer
		
		For i = 1 To Npoint
			NvarP(Kcomp(i)) = 3
		Next i
		For i = 1 To Nelem
			If KindElem(i) > 1 Then
				For j = 1 To 2
					k = NNelem(i, j)
					NvarP(Kcomp(k)) = 6
				Next j
			End If
		Next i
		
	End Sub
	
	
	Private Sub NvarPSet2(ByVal kcbuf() As Integer, ByRef nvarb() As Integer)
		
		Dim i, j, k As Integer
		
		For i = 1 To Npoint
			nvarb(kcbuf(i)) = 3
		Next i
		For i = 1 To Nelem
			If KindElem(i) > 1 Then
				For j = 1 To 2
					k = NNelem(i, j)
					nvarb(kcbuf(k)) = 6
				Next j
			End If
		Next i
		
	End Sub
	''' <summary>
	''' KP1 is the bandwidth of the identity order. Each trial takes axis j as the primary key and
	''' the wider of the other two axes as the second key. The best trial is adopted only if
	''' strictly smaller than KP1; otherwise mb is KP1 and the identity order stays.
	''' </summary>
	Private Sub PnumImproveNew(ByRef mb As Integer, ByVal xbuf() As Single, ByVal ybuf() As Single, ByVal zbuf() As Single)
		
		
		Dim i, j, k, m1, kd1, kd2, n1 As Integer
		Dim crangex As Single
		Dim n3(3), n4(3) As Integer
		Dim kbuf1(Npoint), nvar2(Npoint) As Integer
		Dim crange(3) As Single
		Dim KP1 As Integer
		
		ReDim Kcomp(Npoint)
		ReDim KRcomp(Npoint)
		ReDim NvarP(Npoint)
		For i = 1 To Npoint
			Kcomp(i) = i
		Next 
		If Ntype = 3 Then Call NvarPSet2(Kcomp, NvarP)
		If Ntype < 3 Then
			Call BandWidth2(KP1, Kcomp)
		Else
			Call BandWidth3(KP1, Kcomp, NvarP)
		End If
		
		For i = 1 To Nelem
			KdrawElem(i) = 1
		Next i
		Call AxisCheck(1, Nelem, crangex, xbuf, ybuf, zbuf)
		
		m1 = 0
		For j = 1 To 3
			n3(1) = j
			Select Case j
				Case 1
					kd1 = 2
					kd2 = 3
				Case 2
					kd1 = 3
					kd2 = 1
				Case 3
					kd1 = 1
					kd2 = 2
			End Select
			crange(kd1) = AxisMax(kd1) - AxisMin(kd1)
			crange(kd2) = AxisMax(kd2) - AxisMin(kd2)
			If crange(kd1) > crange(kd2) Then
				n3(2) = kd1
				n3(3) = kd2
			Else
				n3(2) = kd2
				n3(3) = kd1
			End If
			Call ShellSort2(n3, kbuf1, xbuf, ybuf, zbuf)
			If Ntype = 3 Then Call NvarPSet2(kbuf1, nvar2)
			If Ntype < 3 Then
				Call BandWidth2(mb, kbuf1)
			Else
				Call BandWidth3(mb, kbuf1, nvar2)
			End If
			n1 = 0
			' j = 1 always seeds the best result, and the strict test keeps the earliest trial on
			' a tie.
			If j = 1 Or mb < m1 Then n1 = 1
			If n1 > 0 Then
				For k = 1 To 3
					n4(k) = n3(k)
				Next 
				m1 = mb
			End If
		Next 
		If m1 < KP1 Then
			For k = 1 To 3
				n3(k) = n4(k)
			Next 
			
			' The best order is sorted again because kbuf1 still holds the last trial.
			Call ShellSort2(n3, kbuf1, xbuf, ybuf, zbuf)
			If Ntype = 3 Then Call NvarPSet2(kbuf1, nvar2)
			If Ntype < 3 Then
				Call BandWidth2(mb, kbuf1)
			Else
				Call BandWidth3(mb, kbuf1, nvar2)
			End If
			
			For i = 1 To Npoint
				Kcomp(i) = kbuf1(i)
			Next 
			If Ntype = 3 Then
				For i = 1 To Npoint
					NvarP(i) = nvar2(i)
				Next 
			End If
		Else
			mb = KP1
		End If
		
		' KRcomp is the inverse map: Kcomp(4) = 1 gives KRcomp(1) = 4.
		For i = 1 To Npoint
			j = Kcomp(i)
			KRcomp(j) = i
		Next 
		
		
	End Sub
	
	
	Private Sub ReqTime(ByVal crate As Single, ByVal rmesh As Single, ByVal b1 As Single)
		
		Dim daisu As System.Drawing.Graphics
		Dim d As String
		Dim tc As Single
		Dim dd As String
		
		'バッファの準備(PictureBox2 にてしようする)
		daisu = PictureBox2.CreateGraphics()
		
		dd = ""
		
		' A negative b1 has a day of seconds added. tc scales b1 by rmesh / crate; for example b1
		' 60, rmesh 3 and crate 1 give 180.
		If b1 < 0 Then b1 = b1 + 24 * 3600
		tc = b1 * rmesh / crate
		Call TimConv(dd, (tc))
		d = "残り " & dd
		
		daisu.Clear(System.Drawing.Color.White)
		Using dfont As New System.Drawing.Font("ＭＳ ゴシック", 9!)
			daisu.DrawString(d, dfont, System.Drawing.Brushes.Black, 1!, 1!)
		End Using
		daisu.Dispose()
	End Sub
	''' <summary>
	''' Creates SwK over Fy and writes the header without closing it. The header lists time-step
	''' settings when KAnal is 0 and iteration settings otherwise, then the matrix maxima, so
	''' MatMaxCalc must run first.
	''' </summary>
	Private Sub ResFile1U()
		
		Dim stype, g As String
		
		SwK = New System.IO.StreamWriter(Fy)
		If KindVEqua = 0 Then
			stype = "ＭＫ型"
		Else
			stype = "ＭＣＫ型"
		End If
		g = "＜＜" & stype & "部材３Ｄ振動応答解析の結果＞＞"
		SwK.WriteLine(g)
		SwK.WriteLine(Title)
		g = "［入力ﾃﾞｰﾀﾌｧｲﾙ］," & Fm
		SwK.WriteLine(g)
		If KAnal = 0 Then
			g = "一般応答"
		Else
			g = "周波数応答"
		End If
		g = "解析種類：" & g
		SwK.WriteLine(g)
		If KindSLoad = 0 Then
			SwK.WriteLine("静荷重なし")
		Else
			SwK.WriteLine("静荷重有り")
		End If
		g = "＜パラメーター条件＞"
		SwK.WriteLine(g)
		If KAnal = 0 Then
			g = "計算打切り時間," & Str(TimeMax)
			SwK.WriteLine(g)
			g = "計算時間間隔," & Str(DTime)
			SwK.WriteLine(g)
			g = "振動外力時間間隔の倍率," & Str(NstepF)
			SwK.WriteLine(g)
			g = "出力時間間隔の倍率," & Str(Nstep)
			SwK.WriteLine(g)
		Else
			g = "最大繰返し数," & Str(NKmax)
			SwK.WriteLine(g)
			g = "１周期分割数," & Str(NdivCyc)
			SwK.WriteLine(g)
			g = "収束判定誤差比率," & Str(EpsCalc)
			SwK.WriteLine(g)
		End If
		g = "-------------------------------------------------------"
		SwK.WriteLine(g)
		SwK.WriteLine("＊＊＊ 計算結果 ＊＊＊")
		g = "Ｍ行列要素の最大値," & Str(RMmax)
		SwK.WriteLine(g)
		If KindVEqua = 1 Then
			g = "Ｃ行列要素の最大値," & Str(Cmax)
			SwK.WriteLine(g)
		End If
		g = "Ｋ行列要素の最大値," & Str(RKmax)
		SwK.WriteLine(g)
	End Sub
	
	
    ''' <summary>
    ''' The label is TimeNew when KAnal is 0; otherwise it is the angle within the cycle, for
    ''' example istep 2 of 8 gives 90. A kh of -2 or less writes no excitation rows.
    ''' </summary>
    Private Sub ResFile2(ByVal kh As Integer, ByVal istep As Integer)
		
		Dim g, h, kk As String
		Dim k, i, m, j, NvarX As Integer
		Dim pp, Theta, dsum As Single
		Dim dbuf(6) As Single
		
		kk = "-------------------------------------------------------"
		If KAnal = 0 Then
			h = "時間、"
			Theta = TimeNew
		Else
			h = "角度、"
			Theta = 360.0 * istep / NdivCyc
		End If
		SwK.WriteLine(kk)
		If KAnal = 0 Then
			g = "＜時間メッシュ番号、時間＞"
			g = g & "," & Str(istep) & "," & Str(TimeNew)
			SwK.WriteLine(g)
		Else
			g = "＜周期内メッシュ番号、角度、周期内時間＞"
			pp = DTime * istep
			g = g & "," & Str(istep) & "," & Str(Theta) & "," & Str(pp)
			SwK.WriteLine(g)
		End If
		SwK.WriteLine("＜振動外力データ＞")
		If kh > -2 Then
			If KindLvib = 0 Then
				If Ntype = 1 Then
					g = h & "節点番号、各方向外力（X、Y、Z）"
				Else
					g = h & "節点番号、各方向外力（X、Y、Z、θx、θy、θz）"
				End If
			Else
				If Ntype = 1 Then
					g = h & "節点番号、各方向加速度（X、Y、Z）"
				Else
					g = h & "節点番号、各方向加速度（X、Y、Z、θx、θy、θz）"
				End If
			End If
			SwK.WriteLine(g)
			For j = 1 To NPvib
				g = Str(Theta) & ",  " & Str(KPvib(j))
				For k = 1 To Ndim
					pp = FLoadVibX(j, k)
					g = g & ",  " & Str(pp)
					' Compares by absolute value but stores the signed value.
					If Math.Abs(pp) > Math.Abs(FLvibMax(k)) Then
						FLvibMax(k) = pp
						KFLvibMax(k) = KPvib(j)
						TFLvibMax(k) = Theta
					End If
				Next k
				SwK.WriteLine(g)
			Next j
		Else
			SwK.WriteLine("  なし")
		End If
		If Ntype = 1 Then
			g = h & "節点番号、δX、δY、δZ"
		Else
			g = h & "節点番号、δX、δY、δZ、θx、θy、θz"
		End If
		
		
		SwK.WriteLine("＜変位データ＞")
		SwK.WriteLine(g)
		For j = 1 To Npoint
			g = Str(Theta) & ",  " & Str(j)
			If Ntype < 3 Then
				i = Ndim * (j - 1)
				NvarX = Ndim
			Else
				i = LrD(j) - 1
				NvarX = NvarPD(j)
			End If
			dsum = 0
			For k = 1 To NvarX
				m = i + k
				' The written displacement is the static TfS plus the dynamic Disp2 of the mapped
				' equation.
				pp = TfS(m) + Disp2(Lcomp(m))
				g = g & ",  " & Str(pp)
				dbuf(k) = pp
				If k < 4 Then dsum = dsum + pp * pp
			Next k
			SwK.WriteLine(g)
			' dbuf(0) is the translational magnitude. For example, 3, 4, 0 gives 5.
			dbuf(0) = Math.Sqrt(dsum)
			For k = 0 To NvarX
				If Math.Abs(dbuf(k)) > Math.Abs(DispMax(k)) Then
					DispMax(k) = dbuf(k)
					KDispMax(k) = j
					TDispMax(k) = Theta
				End If
			Next k
		Next j
		
	End Sub
	
End Class
