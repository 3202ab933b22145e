' Writes a run's peak displacement and stress results to the SwK writer, and also builds a shorter
' summary in CalcRes. Most of the remaining routines share one profile (skyline) storage of a
' symmetric matrix: Tk is a one-dimensional array, Idiag(j) is the position of column j's
' diagonal, and entry (r, j) with r <= j sits at Idiag(j) - j + r. TfD holds the right-hand side.
' Store, StoreS, SpringSet and TKmatSet add terms into Tk before RestCond imposes prescribed
' displacements, Solver1 then factors Tk in place, and Solver2 reduces and back-substitutes TfD
' against that factor. The file also has node sorting, time-formatting helpers and the element
' transformation matrix builder.
Imports System.IO
Imports System.Math
Partial Public Class Bars3VRCal3
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナーで生成されたコード "

#End Region

#Region "共通変数の定義と再定義"

#End Region

#Region "　変位応力結果のファイル出力"

    ''' <summary>
    ''' iconv only matters when KAnal = 1. Values 0 and 1 write a short convergence message and
    ''' stop. For KAnal = 0, or for iconv of 2 or more, the full tables are written.
    ''' </summary>
    Private Sub ResFile3(ByVal iconv As Integer)
        'スタート時のファイル出力、Kanalが1で収束無ければ計算を止める事を反映したもの
        ' 　　出力:なし、　　　入力:KAnal,DispMax,FLvibMax,TDispMax,TFLvibMax,
        'Tfmax,Tfmin,Ntype
        '

        Dim a As String = ""
        Dim b As String
        Dim c As String = "-------------------------------------------------------"
        SwK.WriteLine(c)
        ' Uses And, not AndAlso, so both tests are always evaluated; they have no side effects.
        If KAnal = 1 And iconv < 2 Then
            If iconv = 0 Then
                SwK.WriteLine("収束なし")
            Else : SwK.WriteLine("最終回に収束有り")
            End If
            Exit Sub
        End If

        '振動外力と変位の最大値データ

        SwK.WriteLine("＜振動外力と変位の最大値データ＞")
        b = "注）絶対値の最大。"
        SwK.WriteLine(b)
        ' Assignment, not append, so CalcRes is rebuilt from scratch on each full report.
        CalcRes = "＜変位の最大値データ＞" & Cr & b
        b = "変数項目、  最大値、          節点番号、"
        If KAnal = 0 Then : b = b & "   時間"
        Else : b = b & "   周期内角度"
        End If
        SwK.WriteLine(b)
        CalcRes = CalcRes & Cr & b
        Dim i, k As Integer
        For i = 1 To Ndim
            ' The Single is tested as a Boolean, so only components with a nonzero peak force get
            ' a row.
            If FLvibMax(i) Then
                Select Case i
                    Case 1 : b = "Ｆvx"
                    Case 2 : b = "Ｆvy"
                    Case 3 : b = "Ｆvz"
                    Case 4 : b = "Ｍvx"
                    Case 5 : b = "Ｍvy"
                    Case 6 : b = "Ｍvz"
                End Select
                b = b & ",  "
                ' Each field is padded to a fixed character column (10, 30, then 42), counted by
                ' Len in characters. Example: "Ｆvx,  " is 6 characters, so 4 spaces come before
                ' the value.
                b = b & Space(10 - Len(b)) & Str(FLvibMax(i)) & ",  "
                b = b & Space(30 - Len(b)) & Str(KFLvibMax(i)) & ",  "
                b = b & Space(42 - Len(b)) & Str(TFLvibMax(i))
                SwK.WriteLine(b)
            End If
        Next
        ' Index 0 is the total displacement row, so there is one more row than Ndim.
        For i = 0 To Ndim
            Select Case i
                Case 0 : b = "全δ"
                Case 1 : b = "δX"
                Case 2 : b = "δY"
                Case 3 : b = "δZ"
                Case 4 : b = "θx"
                Case 5 : b = "θy"
                Case 6 : b = "θz"
            End Select
            b = b & ",  "
            b = b & Space(10 - Len(b)) & Str(DispMax(i)) & ",  "
            b = b & Space(30 - Len(b)) & Str(KDispMax(i)) & ",  "
            b = b & Space(42 - Len(b)) & Str(TDispMax(i))
            SwK.WriteLine(b)
            ' Only the total and the three translational rows (i = 0 to 3) go into the CalcRes
            ' summary; rotations are written to the file only.
            If i < 4 Then CalcRes = CalcRes & Cr & b
        Next

        SwK.WriteLine(c)
        SwK.WriteLine("＜応力・軸力等の最大・最小値データ＞")
        b = "注）正負の最大、最小。"
        SwK.WriteLine(b)
        CalcRes = CalcRes & Cr & "＜応力の最大・最小値データ＞"
        b = "変数項目、    変数値、          要素番号、  節点番号、"
        If KAnal = 0 Then : b = b & "   時間"
        Else : b = b & "   周期内角度"
        End If
        SwK.WriteLine(b)
        CalcRes = CalcRes & Cr & b
        ' Ntype = 1 reports five quantities, 0 to 4. Other types report eleven, 0 to 10, including
        ' torsion and bending terms.
        If Ntype = 1 Then
            For i = 0 To 4
                Select Case i
                    Case 0 : a = "軸σf "
                    Case 1 : a = "軸力 "
                    Case 2 : a = "剪断ＦyB "
                    Case 3 : a = "剪断ＦzB "
                    Case 4 : a = "剪断τA "
                End Select
                For k = 1 To 2
                    Select Case k
                        Case 1 'Max
                            b = a & "max,  "
                            b = b & Space(12 - Len(b)) & Str(Zfmax(i)) & ",  "
                            b = b & Space(32 - Len(b)) & Str(KEfmax(i)) & ",  "
                            b = b & Space(44 - Len(b)) & Str(KPfmax(i)) & ",  "
                            b = b & Space(56 - Len(b)) & Str(Tfmax(i))
                            SwK.WriteLine(b)
                            ' The summary keeps only the axial stress max and the shear τA max for
                            ' this element type.
                            If i = 0 Or i = 4 Then CalcRes = CalcRes & vbCrLf & b

                        Case 2 'Min
                            ' Index 4 (shear τA) has a max row but no min row.
                            If i < 4 Then
                                b = a & "min,  "
                                b = b & Space(12 - Len(b)) & Str(Zfmin(i)) & ",  "
                                b = b & Space(32 - Len(b)) & Str(KEfmin(i)) & ",  "
                                b = b & Space(44 - Len(b)) & Str(KPfmin(i)) & ",  "
                                b = b & Space(56 - Len(b)) & Str(Tfmin(i))
                                SwK.WriteLine(b)
                                If i = 0 Then CalcRes = CalcRes & vbCrLf & b
                            End If
                    End Select
                Next
            Next
        Else
            For i = 0 To 10
                Select Case i
                    Case 0 : a = "軸σf "
                    Case 1 : a = "軸力 "
                    Case 2 : a = "剪断ＦyB "
                    Case 3 : a = "剪断ＦzB "
                    Case 4 : a = "捩りＭxB "
                    Case 5 : a = "曲げＭyB "
                    Case 6 : a = "曲げＭzB "
                    Case 7 : a = "曲げσb "
                    Case 8 : a = "合計σA "
                    Case 9 : a = "剪断τA "
                    Case 10 : a = "捩りτp "
                End Select

                ' Max rows are written for all eleven quantities. Min rows stop at index 8, so the
                ' two shear stresses (9 and 10) get only a max.
                For k = 1 To 2
                    Select Case k
                        Case 1 'Max
                            b = a & "max,  "
                            b = b & Space(12 - Len(b)) & Str(Zfmax(i)) & ",  "
                            b = b & Space(32 - Len(b)) & Str(KEfmax(i)) & ",  "
                            b = b & Space(44 - Len(b)) & Str(KPfmax(i)) & ",  "
                            b = b & Space(56 - Len(b)) & Str(Tfmax(i))
                            SwK.WriteLine(b)
                            ' The summary takes index 0 and indexes 7 to 10. Together with the min
                            ' rule below, that gives both max and min for 0, 7 and 8, and only max
                            ' for 9 and 10.
                            If i = 0 Or i > 6 Then CalcRes = CalcRes & vbCrLf & b

                        Case 2 'Min
                            If i < 9 Then
                                b = a & "min,  "
                                b = b & Space(12 - Len(b)) & Str(Zfmin(i)) & ",  "
                                b = b & Space(32 - Len(b)) & Str(KEfmin(i)) & ",  "
                                b = b & Space(44 - Len(b)) & Str(KPfmin(i)) & ",  "
                                b = b & Space(56 - Len(b)) & Str(Tfmin(i))
                                SwK.WriteLine(b)
                                If i = 0 Or i > 6 Then CalcRes = CalcRes & vbCrLf & b
                            End If
                    End Select
                Next
            Next
        End If
    End Sub

#End Region


#Region "任意自由度に節点変位拘束を与える"

    ''' <summary>
    ''' Fixes equation k to the value ub in the unfactored profile matrix. Each stored coefficient
    ''' in row k and column k is moved to the right-hand side as -coefficient*ub and then zeroed,
    ''' the diagonal becomes 1, and TfD(k) = ub. Must run after all stiffness terms are in Tk and
    ''' before Solver1.
    ''' </summary>
    Private Sub RestCond(ByVal k As Integer, ByVal mb As Integer,
                         ByVal nx As Integer, ByVal ub As Single)
        '
        '　注）ﾊﾞﾝﾄﾞ幅mb,要素数nxのとき、自由度k=0が拘束されている場合
        '　　　kwmax=nxとせよ。拘束の強制変位はuba。
        'Idiag(i):主対角要素の位置を与える、　　Tfを分配する。
        '　入力:i,k,mb,nx,Idiag(),　　　出力:Tfd(),Tk()

        Dim js, j, i, i1, i2, i3 As Integer
        ' First the column-k entries above the diagonal are cleared, rows max(1, k-mb+1) to k-1.
        ' Example: k=5, mb=3 checks rows 3 and 4.
        If k > 1 Then
            i = k - mb + 1
            If i < 1 Then i = 1
            For j = i To k - 1
                i1 = k - j
                i2 = Idiag(k) - i1
                ' Only positions above the previous column's diagonal belong to column k; lower
                ' positions are outside its stored profile and are skipped.
                If i2 > Idiag(k - 1) Then
                    ' A zero ub is false here, so for a fixed support only the zeroing happens and
                    ' TfD is untouched.
                    If ub Then
                        TfD(j) = TfD(j) - Tk(i2) * ub
                    End If
                    Tk(i2) = 0.0
                End If
            Next
        End If
        ' Next, row k is cleared in the later columns k+1 to k+js-1, which hold the row-k entries
        ' of the upper triangle.
        If k < nx Then
            js = mb
            ' Keeps the scan inside the matrix. Example: nx=6, k=5, mb=3 gives 7 > 6, so js = 2
            ' and only column 6 is visited.
            If k + mb - 1 > nx Then js = nx - k + 1
            For j = 2 To js
                i2 = Idiag(k + j - 1) - j + 1
                If i2 > Idiag(k + j - 2) Then
                    If ub Then
                        i3 = k + j - 1
                        TfD(i3) = TfD(i3) - Tk(i2) * ub
                    End If
                    Tk(i2) = 0.0
                End If
            Next
        End If
        Tk(Idiag(k)) = 1.0
        TfD(k) = ub
    End Sub

#End Region

#Region "節点変位の並べ替えを行う"

    Private Sub RoundPrep2(ByRef kind As Integer, ByRef nb As Integer, ByVal zb As Single)
        '
        'ラウンドオフを仮想的に求める
        'nb は小数点以下の桁数 kind=0 は小数点がない場合

        Dim zbf, zbb As String
        Dim nall, nc As Integer
        zbf = LTrim(Str(zb))
        nall = Len(zbf)
        nc = InStr(zbf, ".")
        If nc > 0 Then
            'nb = 最大変位の小数点以下の桁数
            kind = 1
            ' Example: Str(12.345) trimmed is "12.345", so nall = 6, nc = 3 and nb = 3 decimals.
            nb = nall - nc
        Else
            'nb = 少数のない零桁数
            kind = 0
            nb = 0
            ' Without a point, nb ends as the count of trailing zeros plus one: "1200" gives nb =
            ' 3. The count stops at the first digit, so "0" gives nb = 1.
            Do
                nb = nb + 1
                zbb = zbf.Substring(nall - nb, 1)
            Loop While zbb = "0" And nb < nall
        End If
    End Sub

    ''' <summary>
    ''' Orders nodes by one coordinate, chosen by kbuf(1): 1 is X, 2 is Y, 3 is Z. On return,
    ''' kcbuf(node) holds that node's new position.
    ''' </summary>
    Private Sub ShellSort2(ByVal kbuf() As Integer, ByRef kcbuf() As Integer,
        ByVal xbuf() As Single, ByVal ybuf() As Single, ByVal zbuf() As Single)

        Dim i As Integer
        Dim nsort(Npoint) As Integer
        Dim work(Npoint) As Single
        Select Case kbuf(1)
            Case 1
                ' nsort starts as the identity, so after sorting nsort(i) is the original node in
                ' sorted place i.
                For i = 1 To Npoint
                    nsort(i) = i
                    work(i) = Xdata(i)
                Next
            Case 2
                For i = 1 To Npoint
                    nsort(i) = i
                    work(i) = Ydata(i)
                Next
            Case 3
                For i = 1 To Npoint
                    nsort(i) = i
                    work(i) = Zdata(i)
                Next
        End Select

        ShellSortStd(Npoint, nsort, work)
        MiniSort2(kbuf, nsort, work, xbuf, ybuf, zbuf)
        ' Inverts the permutation. Example: if node 7 ends in place 2, then nsort(2) = 7 and
        ' kcbuf(7) = 2.
        For i = 1 To Npoint
            kcbuf(nsort(i)) = i
        Next
    End Sub

    ''' <summary>
    ''' Shell sort with the gap halved each pass (integer division), sorting work ascending over
    ''' indexes 1 to nx and moving nsort along with it. For nx &lt;= 1 nothing runs.
    ''' </summary>
    Private Sub ShellSortStd(ByVal nx As Integer, ByRef nsort() As Integer,
                             ByRef work() As Single)

        Dim i, j, k, n As Integer
        Dim w As Single
        n = nx
        Do While n > 1
            n = n \ 2
            For j = n + 1 To nx
                w = work(j)
                k = nsort(j)
                i = j - n
                ' The >= test also shifts equal keys, so nodes with the same coordinate may change
                ' their relative order.
                Do While work(i) >= w
                    work(i + n) = work(i)
                    nsort(i + n) = nsort(i)
                    i = i - n
                    ' Exit before work(i) is read with i <= 0, since index 0 is not part of the
                    ' data.
                    If i <= 0 Then Exit Do
                Loop

                work(i + n) = w
                nsort(i + n) = k
            Next
        Loop
    End Sub

#End Region

#Region "バンド幅連立一次方程式のソルバ、Solver,StiffSolver,StStiffSolver"
    ''' <summary>
    ''' In-place LDLᵀ factorization of the profile matrix, one column j at a time. Off-diagonal
    ''' entries are replaced by L and diagonals by D, and Solver2 relies on this form.
    ''' </summary>
    Private Sub Solver1(ByVal nx As Integer)

        Dim g As Graphics = PictureBox2.CreateGraphics()
        Dim myFont As New Font("ＭＳ ゴシック", 9)
        Dim myBrush As Brush = New SolidBrush(Color.Black)
        Dim sec2 As String = ""
        Dim sec1 As String = "ｿﾙﾊﾞｰ1 計算中   "
        TimCal(1, sec2)
        sec1 = sec1 & sec2
        g.Clear(Color.White)
        g.DrawString(sec1, myFont, myBrush, 1, 1)
        ' The message is drawn once, so the font and brush are released at once.
        myFont.Dispose()
        myBrush.Dispose()
        Application.DoEvents()
        Dim k As Integer
        Dim i, j, j1, j2, m, m1, m2, m3, mc, n, n1, n2, n3 As Integer
        Dim c As Double
        k = 0
        For j = 2 To nx
            ' i is the offset that maps row m of column j to Tk(i + m). n1 is the first stored row
            ' of column j.
            i = Idiag(j) - j
            n1 = Idiag(j - 1) - i + 1
            For m = n1 To j
                c = 0.0
                mc = Idiag(m) - m
                j2 = 1
                ' j2 is the first stored row of column m; column 1 has only its diagonal, so j2
                ' stays 1.
                If m > 1 Then j2 = Idiag(m - 1) - mc + 1
                n2 = n1
                ' Products only exist where both columns are stored, so the sum starts at the
                ' later of the two first rows.
                If j2 > n1 Then n2 = j2
                j1 = i + m
                m2 = m - 1
                For m3 = n2 To m2
                    If n2 <= m2 Then
                        m1 = i + m3
                        n = Idiag(m3)
                        n3 = mc + m3
                        ' c accumulates L(m3,j)·D(m3)·L(m3,m), using values of column j already
                        ' turned into L earlier in this loop.
                        c = c + Tk(m1) * Tk(n) * Tk(n3)
                    End If
                Next
                ' At the diagonal, D(j) = a(j,j) − c. Above it, L(m,j) = (a(m,j) − c)/D(m).
                If m = j Then
                    m1 = i + j
                    Tk(m1) = Tk(m1) - c
                Else
                    n = Idiag(m)
                    Tk(j1) = (Tk(j1) - c) / Tk(n)
                End If
            Next
            ' Lets the form process messages once every 1000 columns.
            If k < 999 Then
                k = k + 1
            Else
                Application.DoEvents()
                k = 0
            End If
        Next
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Solves with the factor left by Solver1, overwriting TfD with the solution. The steps are
    ''' forward reduction with the unit L, division by D, then back substitution. mh bounds how many
    ''' later columns each back-substitution row scans.
    ''' </summary>
    Private Sub Solver2(ByVal mh As Integer, ByVal nx As Integer)

        Dim g As Graphics = PictureBox2.CreateGraphics()
        Dim myFont As New Font("ＭＳ ゴシック", 9)
        Dim myBrush As Brush = New SolidBrush(Color.Black)
        Dim sec2 As String = ""
        Dim sec1 As String = "ｿﾙﾊﾞｰ2 計算中   "
        TimCal(1, sec2)
        sec1 = sec1 & sec2
        g.Clear(Color.White)
        g.DrawString(sec1, myFont, myBrush, 1, 1)
        ' The message is drawn once, so the font and brush are released at once.
        myFont.Dispose()
        myBrush.Dispose()
        Application.DoEvents()
        Dim m, m1, m2, ih, j, n, j1 As Integer
        Dim c As Double
        For j = 2 To nx
            c = 0.0
            m = Idiag(j) - j
            m1 = Idiag(j - 1) - m + 1
            m2 = j - 1

            ' m1 = j means column j stores only its diagonal, so there is nothing to subtract.
            If m1 <> j Then
                For n = m1 To m2
                    ih = m + n
                    c = c + Tk(ih) * TfD(n)
                Next
            End If

            TfD(j) = TfD(j) - c
        Next

        For j = 1 To nx
            j1 = Idiag(j)
            ' A zero or negative pivot shows the matrix is not positive definite. The message is
            ' shown and End terminates the whole program.
            If Tk(j1) <= 0 Then
                sec1 = "ｿﾙﾊﾞｰ2でﾋﾟﾎﾞｯﾄが0以下になりました！"
                MsgBox(sec1, MsgBoxStyle.OkOnly, "計算エラー")
                End
            End If
            TfD(j) = TfD(j) / Tk(j1)
        Next

        ' Back substitution from the last unknown upward; TfD(nx) is already final after the
        ' division.
        For j = nx - 1 To 1 Step -1
            m1 = j + 1
            m2 = m1 + mh - 1
            If m2 > nx Then m2 = nx
            c = 0.0
            For n = m1 To m2
                ' The left side is the first stored row of column n, so only columns whose profile
                ' reaches row j contribute.
                If Idiag(n - 1) - Idiag(n) + n + 1 <= j Then
                    ih = Idiag(n) - n + j
                    c = c + Tk(ih) * TfD(n)
                End If
            Next
            TfD(j) = TfD(j) - c
        Next
        g.Dispose()
    End Sub

#End Region

#Region "線形ばね"
    ''' <summary>
    ''' Adds linear springs into Tk and forces into TfD, using the equation numbering Ndim*(Kcomp−1)
    ''' when Ntype &lt; 3 and Lr−1 otherwise. Spring stiffness is subtracted from the stored
    ''' coefficients, which fixes the sign convention these matrix terms follow.
    ''' </summary>
    Private Sub SpringSet()
        'Kcomp(),Ccomp(),Idiag()を反映させる
        '　入力:Nspring,Kspring,Idiag(),Is,Lr(),KPspring(,),Ntype()
        '      Cspring()(全体系),Fspring()(全体系),CosBar()
        '　出力:Tk()修正,Tf()修正

        Dim k, i, i1, j, K1, K2, J1, m, n As Integer
        Dim Rj, Csp(3), Cs(3), CSVkv(3), Ksp(3), Fsp(3) As Single
        For k = 1 To Nspring
            ' A zero second node means a spring from one node to ground. Its three components act
            ' separately on the node's first three equations, with no coupling terms.
            If KPspring(k, 2) = 0 Then
                If Ntype < 3 Then
                    J1 = Ndim * (Kcomp(KPspring(k, 1)) - 1)
                Else : J1 = Lr(KPspring(k, 1)) - 1
                End If
                For i = 1 To 3
                    J1 = J1 + 1
                    m = Idiag(J1)
                    Tk(m) = Tk(m) - Cspring(k, i)
                    TfD(J1) = TfD(J1) + Fspring(k, i)
                Next
            Else
                ' For a two-node spring, only the first stiffness and force components are used,
                ' and they are spread along Csp, which CosCalc2 fills from the two nodes'
                ' coordinates.
                K1 = KPspring(k, 1)
                K2 = KPspring(k, 2)
                Cs(1) = Xdata(K1)
                Cs(2) = Ydata(K1)
                Cs(3) = Zdata(K1)
                CSVkv(1) = Xdata(K2)
                CSVkv(2) = Ydata(K2)
                CSVkv(3) = Zdata(K2)
                CosCalc2(Cs, CSVkv, Csp)
                For i = 1 To 3
                    Ksp(i) = Cspring(k, 1) * Csp(i)
                    Fsp(i) = Fspring(k, 1) * Csp(i)
                Next
                If Ntype < 3 Then
                    K1 = Ndim * (Kcomp(K1) - 1)
                    K2 = Ndim * (Kcomp(K2) - 1)
                Else
                    K1 = Lr(K1) - 1
                    K2 = Lr(K2) - 1
                End If
                ' The same 3×3 block c·Csp·Cspᵀ goes on each node's diagonal block. The force
                ' enters with + at the first node and − at the second.
                For j = 1 To 2
                    If j = 1 Then
                        J1 = K1
                        Rj = 1.0
                    Else
                        J1 = K2
                        Rj = -1.0
                    End If
                    For i = 1 To 3
                        J1 = J1 + 1
                        m = Idiag(J1)
                        Tk(m) = Tk(m) - Ksp(i) * Csp(i)
                        TfD(J1) = TfD(J1) + Rj * Fsp(i)
                        ' Within a node's block only entries to the right of the diagonal are
                        ' written, matching the upper-triangle storage.
                        If i < 3 Then
                            For i1 = i + 1 To 3
                                n = J1 + i1 - i
                                m = Idiag(n) - n + J1
                                Tk(m) = Tk(m) - Ksp(i) * Csp(i1)
                            Next
                        End If
                        ' The coupling block between the two nodes is written once, from the node
                        ' whose equations come first, so it lands above the diagonal. When K1 =
                        ' K2, no coupling is added.
                        If j = 1 And K1 < K2 Then
                            For i1 = 1 To 3
                                n = K2 + i1
                                m = Idiag(n) - n + J1
                                Tk(m) = Tk(m) + Ksp(i) * Csp(i1)
                            Next
                        ElseIf j = 2 And K2 < K1 Then
                            For i1 = 1 To 3
                                n = K1 + i1
                                m = Idiag(n) - n + J1
                                Tk(m) = Tk(m) + Ksp(i) * Csp(i1)
                            Next
                        End If
                    Next
                Next
            End If
        Next
    End Sub

#End Region

#Region "剛性行列、質量行列、平均速度項の一時記憶ワークより転送chkOK"

    ''' <summary>
    ''' Adds the element matrix Ek into Tk, using Idiag0 for positions. NPrefer(K) gives the global
    ''' equation of local variable K, and values &lt;= 0 are skipped. Only k1 &gt;= K is visited, so
    ''' each symmetric pair is added once.
    ''' </summary>
    Private Sub Store()
        '　注）RT()=Rtemp()+Rkcl()
        'Tk(Idiag0(m1)-n1)+=RT(is,m1,n1)
        '　入力:KPrefer(i)[i=1,Nvar],Idiag0()=Ifmx,Ifmx2[節点並べ替を行う直前のIfmx
        'ie(i,j)[i=1,4,j=0,mpp(i)],Rkv(i,j)[i=1,24,j=1,24]
        '　出力:Tk()chkOK

        Dim K, [Is], n1, m1, m2, k1, K2 As Integer
        For K = 1 To Nvar
            [Is] = NPrefer(K)
            If [Is] > 0 Then
                For k1 = K To Nvar
                    K2 = NPrefer(k1) '隣の節点番号
                    If K2 > 0 Then
                        '当該行列要素の行番号m1，列番号n1を求める
                        If [Is] <= K2 Then
                            n1 = [Is]
                            m1 = K2
                        Else
                            n1 = K2
                            m1 = [Is]
                        End If
                        '係数行列への転送
                        m2 = Idiag0(m1) - m1 + n1
                        Tk(m2) = Tk(m2) + Ek(K, k1)
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same assembly as Store, but with positions from Idiag, and the mass-type matrix Em is added
    ''' into RMmatb at the same positions as Ek.
    ''' </summary>
    Private Sub StoreS()
        '剛性行列とモード重量行列のSに関する転送をを行う、
        '　注）RT()=Rtemp()+Rkcl(),Tk(m1)+=RT(is,m1,n1),
        '　　　RM(is,m1,n1)=Rmass(is,m1,n1)+alpha*Rkcl(is,m1,n1)
        'Cralph()[is,m1,n1]=重量行列の(m1,n1)要素で節点番号is,
        '　入力:KPrefer(i)[i=1,Nvar],Idiag()=Ifmx,Inumbk()[節点並べ替を行う直前のIfmx],
        'ie(i,j)[i=1,4,j=0,mpp(i)],Rkv(i,j)[i=1,24,j=1,24]
        '　出力:Tk()chkOK,RMmatb()chkOK

        Dim n1, n2, m1, k, k1, K2, m2 As Integer

        For k = 1 To Nvar
            'k=重量の存在する質点番号、節点is
            n1 = NPrefer(k)
            If n1 > 0 Then
                For k1 = k To Nvar
                    '隣の節点番号K2を見つける
                    K2 = NPrefer(k1)
                    If K2 > 0 Then
                        If n1 <= K2 Then
                            n2 = n1
                            m2 = K2
                        Else
                            n2 = K2
                            m2 = n1
                        End If
                        ' m1 is the Tk and RMmatb position of entry (n2, m2) with n2 <= m2.
                        m1 = Idiag(m2) - m2 + n2
                        'Rtemp(Is,K,m1)=Rkcl(Is,K,m1)+Rmass(Is,K,m1),
                        '　　Cralph=Rmass+alpha*Rkcl
                        '剛性行列とモード重量行列のK=Ifmx以下列方向へ転送する、
                        'TT(m2-m1)=Tk(m2-m1)+Rtemp(is,m1,m2),
                        '　　RMM(m2-m1)=RMM(m2-m1)+Cralph(is,m1,m2)
                        Tk(m1) = Tk(m1) + Ek(k, k1)   '加算継続
                        RMmatb(m1) = RMmatb(m1) + Em(k, k1)
                    End If
                Next
            End If
        Next
    End Sub

#End Region

#Region "節点外力項の整理"

    Private Sub TfVecClear(ByVal nx As Integer)

        For j As Integer = 1 To nx
            TfD(j) = 0.0
        Next
    End Sub

#End Region

#Region "時刻表示用サブルーチン"

    ''' <summary>
    ''' Formats seconds as hours, minutes and seconds. The seconds part is rounded by CInt after
    ''' adding 1. Example: 3725.4 gives ih = 1, then 125.4, iminut = 2, CInt(6.4) = 6, so " 1h 2min
    ''' 6s". rsec is ByVal, so the caller's value is unchanged.
    ''' </summary>
    Private Sub TimConv(ByRef tima As String, ByVal rsec As Single)

        Dim ih, iminut As Single
        ih = Int(rsec / 3600)
        rsec = rsec - ih * 3600
        iminut = Int(rsec / 60)
        rsec = CInt(rsec + 1 - iminut * 60)
        tima = Str(ih) & "h" & Str(iminut) & "min" & Str(rsec) & "s"
    End Sub

    ''' <summary>
    ''' Returns date2 minus date1 in seconds, from the time of day down to milliseconds.
    ''' </summary>
    Private Function TimeLap(ByVal date1 As Date, ByVal date2 As Date) As Single
        '２時間の間の時間請求
        '　入力：date1,date2
        '　サブルーチン：なし

        Dim Lap1, Lap2 As Single
        ' A different calendar day adds exactly 86400 once, whatever the gap in days. Example:
        ' 23:59:50.000 to 00:00:10.500 the next day gives 86410.5 − 86390 = 20.5.
        If date1.Date <> date2.Date Then Lap1 = 86400.0
        Lap2 = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        Lap2 = Lap2 + 0.001 * date1.Millisecond
        Lap1 = Lap1 + 3600 * date2.Hour + 60 * date2.Minute + date2.Second
        Lap1 = Lap1 + 0.001 * date2.Millisecond
        TimeLap = Lap1 - Lap2
    End Function

#End Region

#Region "全体系の剛性行列と質量行列の足し合わせchkOK"

    ''' <summary>
    ''' Forms the step matrix RMmatb + Beta·DTime²·RKmatb, with damping Cmatb weighted by half the
    ''' step, over all NumEff stored entries. Example: DTime = 0.01 and Beta = 0.25 give weights
    ''' 2.5E-5 and 0.005.
    ''' </summary>
    Private Sub TKmatSet()
        'tk22を計算する、　　'TT()をRMMT()とRKMT()から計算する、　　

        Dim KNEs0, K As Integer
        Dim Brng0, Btdt0 As Single
        '　入力:NumEff,Beta=β法の係数,Btdt0,Ntype,Brng0,Ek(,),Em(,)
        '　出力:TkT

        For K = 1 To NumEff
            Tk(K) = 0.0
        Next

        Brng0 = 0.5 * DTime
        Btdt0 = Beta * DTime * DTime

        For K = 1 To NumEff
            Tk(K) = RMmatb(K) + Btdt0 * RKmatb(K)
            ' The full damping matrix is added when KindVEqua = 1 and either KindDamp = 0 or Ndamp
            ' > 0.
            If KindVEqua = 1 AndAlso (KindDamp = 0 Or Ndamp > 0) Then
                Tk(K) = Tk(K) + Brng0 * Cmatb(K)
            End If
        Next
        ' When KindVEqua = 1, KindDamp = 1 and Ndamp = 0, only the Norder diagonal entries get
        ' damping. Any other combination adds none.
        If KindVEqua = 1 AndAlso (KindDamp = 1 And Ndamp = 0) Then
            'フルのｙ'を数える場合
            For K = 1 To Norder
                KNEs0 = Idiag(K)
                Tk(KNEs0) = Tk(KNEs0) + Brng0 * Cmatb(KNEs0)
            Next
        End If
    End Sub

#End Region

#Region "要素の方向余弦とその成分からなる9個の座標変換マトリックスを作成する"

    ''' <summary>
    ''' Copies element ie's three direction-cosine rows into a 3×3 block d.
    ''' </summary>
    Private Sub TransMatrix(ByVal ie As Integer)
        '
        'd(i,j)[i=1～3,j=1～3]=[CosXBar(ie,i),CosYBar(ie,i),CosZBar(ie,i),]
        'Trans(i,j)[i=1～12,j=1～12]=9個の座標変換マトリックス、
        '　入力:CosXBar(,),CosYBar(),CosZBar(),Ntype
        '　出力:Trans(i,j)

        Dim j, i As Integer
        Dim x As Single
        Dim d(3, 3) As Single

        For i = 1 To 3
            For j = 1 To 3
                Select Case i
                    Case 1 : x = CosXBar(ie, j)
                    Case 2 : x = CosYBar(ie, j)
                    Case 3 : x = CosZBar(ie, j)
                End Select
                d(i, j) = x
            Next
        Next

        ' d is placed on the diagonal blocks of Trans: two blocks (indexes 1 to 6) always, and
        ' four (1 to 12) when Ntype > 1. Off-diagonal blocks are not written here and keep their
        ' previous contents.
        For i = 1 To 3
            For j = 1 To 3
                x = d(i, j)
                Trans(i, j) = x
                Trans(i + 3, j + 3) = x
                If Ntype > 1 Then
                    Trans(i + 6, j + 6) = x
                    Trans(i + 9, j + 9) = x
                End If
            Next
        Next

    End Sub

#End Region

End Class
