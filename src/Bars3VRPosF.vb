' Reads one node's displacement history from a results file, computes the amplitude spectrum of
' its X, Y and Z components, and writes a text report. Button1_Click checks the form input and
' then runs the steps in order. InitialSet fixes the sample window N1..N2 and sizes the arrays.
' CfileInput2U fills Fdata1–3. FourierCalc or FFTCalc turns them into FTdata1–3, and StandardCalc
' finds the peak and fills SpectR1–3. ResFileU opens the shared writer SwK and writes the report,
' and Button1_Click then appends the END line and closes it.
Imports System.IO

Public Class Bars3VRPosF

    ''' <summary>
    ''' まず位置座標を指定し、その位置の変位を時系列スペクトル分析するための
    ''' パラメータを入力する
    ''' </summary>
    
    Dim SwK As StreamWriter
    ''' <summary>
    ''' Set only by StandardCalc when a new peak is found: 1, 2 or 3 for X, Y or Z. ResFileU uses it
    ''' to pick the heading of the peak row.
    ''' </summary>
    Dim KDirMax As Integer    '最大値の方向（X,Y,Z）
    Dim KFTNum As Integer     '最大値の時刻番号
    Dim KindFT As Integer     '計算方法（KindFT=0：DFT（基本）、1：FFT（高速）
    Dim N1, N2 As Integer     '開始時刻及び終了時刻No.
    Dim Ndt As Integer        '時刻データの数ー（0～Ndt）
    ''' <summary>
    ''' Derived at load as DTime * Nstep. N1, N2 and Ndt all count in this step, and the report's
    ''' frequency step is based on it.
    ''' </summary>
    Dim Dt As Single          '時間刻み（秒）
    Dim FTmax As Single       '時系列データ最大値
    Dim TimeEnd As Single     '出力時間
    Dim TimeStart As Single   '出力開始時刻
    ''' <summary>
    ''' Indexed 0 to N2-N1: element k holds the displacement at time number N1 + k.
    ''' </summary>
    Dim Fdata1() As Single    'データ配列(1)
    Dim Fdata2() As Single    'データ配列(2)
    Dim Fdata3() As Single    'データ配列(3)
    Dim FTdata1() As Single   'フーリエ計算データ配列(1)
    Dim FTdata2() As Single   'フーリエ計算データ配列(2)
    Dim FTdata3() As Single   'フーリエ計算データ配列(3)
    Dim SpectR1() As Single   '相対比スペクトルデータ配列(1)
    Dim SpectR2() As Single   '相対比スペクトルデータ配列(2)
    Dim SpectR3() As Single   '相対比スペクトルデータ配列(3)

    ''' <summary>
    ''' Each result block starts with a header row: a time mesh row when KAnal = 0, a periodic mesh
    ''' row otherwise. A displacement marker follows, then a column header, then one row per node.
    ''' Nr counts the blocks from 0. Blocks N1..N2 are stored, and reading stops when block N2 + 1
    ''' arrives or the file ends.
    ''' </summary>
    Private Sub CfileInput2U()
        '解析結果ファイルから指定節点の座標とその位置の変位をデータ記録する

        'ローカル変数宣言部
        Dim I, J, JF, JM, NP, N, Np1, Np2, Nr As Integer
        Dim AU(6) As Single   '変位データ
        Dim Sa() As String    '文字列への１行読込み用配列
        Dim Line As String
        Dim SwK As StreamReader

        ProgressBar1.Visible = True
        If Ntype < 3 Then
            JM = Ndim
        Else
            JM = NvarPD(NPgraph)
        End If

        '解析結果ファイルのオープン
        SwK = New StreamReader(Fy)

        JF = 0
        Np1 = N2 + 1
        Nr = 0

        Do
            '時刻の読込み
            If SwK.Peek = -1 Then
                JF = 1
            Else
                ' Any line that is not a block header is skipped, including node rows left unread
                ' by the previous block.
                Sa = SwK.ReadLine.Split(","c)
                If KAnal = 0 Then
                    If Sa(0) = "＜時間メッシュ番号、時間＞" Then
                        ' NP is only scratch here; it is reused below as the array index.
                        NP = Sa(1)
                        TimeNew = Sa(2)
                    Else
                        Continue Do
                    End If
                Else
                    If Sa(0) = "＜周期内メッシュ番号、角度、周期内時間＞" Then
                        NP = Sa(1)
                        AngleN = Sa(2)
                        TimeNew = Sa(3)
                    Else
                        Continue Do
                    End If
                End If
            End If
            If JF = 1 Then Exit Do

            ' A file cut off inside a block ends the reading there, as the end of file does.
            Do
                Line = SwK.ReadLine()
            Loop Until Line = "＜変位データ＞" Or Line Is Nothing
            If Line Is Nothing Then Exit Do

            ' Skips the column header that precedes the node rows.
            Line = SwK.ReadLine()  'ヘッダー行の読込み

            '総節点数に渡る位置の変位データの読込み
            For I = 1 To Npoint
                If Ntype < 3 Then
                    JM = Ndim
                Else
                    JM = NvarPD(I)
                End If
                Sa = SwK.ReadLine.Split(","c)
                For J = 1 To JM
                    ' The first two columns precede the displacements, so columns 2..JM+1 go to
                    ' AU(1..JM). Only AU(1) to AU(3) are stored.
                    AU(J) = Sa(J + 1)
                Next
                If I = NPgraph Then
                    Exit For
                End If
            Next

            ' With N1 = 5 and N2 = 8, blocks 5 to 8 land in indices 0 to 3, and reading block 9
            ' ends the loop.
            If Nr >= N1 And Nr <= N2 Then
                '指定時間区間のとき、変位データを記録
                NP = Nr - N1
                Fdata1(NP) = AU(1)
                Fdata2(NP) = AU(2)
                Fdata3(NP) = AU(3)
            ElseIf Nr > N2 Then
                'データ記録終了のとき終了
                Exit Do
            End If

            Nr += 1
            ' The reading phase fills the bar from 0 to about 10, scaled by the N2 + 1 blocks it
            ' needs.
            ProgressBar1.Value = 10 * Nr / Np1
            Application.DoEvents()
        Loop

        '解析結果ファイルのクローズ
        SwK.Close()

    End Sub

    ''' <summary>
    ''' In-place radix-2 transform on 1-based work arrays: ws1 holds the real part and ws2 the
    ''' imaginary part. It assumes mp is a power of two, which InitialSet arranges when KindFT = 1.
    ''' </summary>
    Private Sub FFTCalc(ByVal mp As Integer, ByRef fdata() As Single, ByRef ftdata() As Single)

        Dim CalT1 As String = ""
        Dim mp2, t, lijump, nstep, m, j, k, kc, lb, l As Integer
        Dim cosx, sinx, ws, cs, ss, wc As Single

        mp2 = mp / 2
        ' For mp = 512, m = 9 butterfly stages.
        m = Int(Math.Log(mp) / Math.Log(2))  'pow(2,m) == mp
        ' ws2 starts at zero because the input samples are real.
        Dim ws1(mp), ws2(mp) As Single ' 計算用配列ワーク

        For lb = 1 To mp
            ws1(lb) = fdata(lb - 1)
        Next lb

        ' ビットリバース
        t = 1 '配列の添字で使うため０スタート
        For l = 1 To mp - 1
            If l < t Then
                wc = ws1(t)
                ws1(t) = ws1(l)
                ws1(l) = wc
            End If
            k = mp / 2
            Do While k < t
                t = t - k
                k = k / 2
            Loop
            t = t + k
        Next l

        '高速フーリエ変換
        nstep = CInt(m / 10.0)
        kc = 1
        ' At stage lijump, butterflies pair elements j = 2^(lijump-1) apart, and each group
        ' repeats every 2^lijump. The factor (ws, cs) starts at 1 + 0i.
        For lijump = 1 To m
            j = 2 ^ (lijump - 1)
            ws = 1
            cs = 0
            wc = PI / j
            cosx = Math.Cos(wc)
            sinx = -Math.Sin(wc)
            For t = 1 To j
                l = t
                While l <= mp
                    k = l + j
                    ' Multiplies element k by the factor (ws, cs). The sum goes to l and the
                    ' difference to k.
                    wc = ws1(k) * ws - ws2(k) * cs
                    ss = ws1(k) * cs + ws2(k) * ws
                    ws1(k) = ws1(l) - wc
                    ws2(k) = ws2(l) - ss
                    ws1(l) = ws1(l) + wc
                    ws2(l) = ws2(l) + ss
                    l = l + (2 ^ lijump)
                End While
                ' Rotates the factor by -PI/j through the angle-sum recurrence rather than calling
                ' Cos and Sin for each t.
                wc = ws
                ss = cs
                ws = wc * cosx - ss * sinx
                cs = wc * sinx + ss * cosx
            Next t
            If kc = nstep Then
                TimCal(1, CalT1)
                Label8.Text = "べき乗No." + Str(lijump) + "  " + CalT1
                ' The transform phase moves the bar from 20 toward 90 as the stages complete.
                ProgressBar1.Value = 2 * 10 + (7 * lijump * 10) / m
                kc = 1
                Application.DoEvents()
            Else
                kc += 1
            End If
        Next lijump

        ' フーリエ係数が c(n)とするとパワースペクトルは
        'ここでは振幅の分布となるa(n)=1/N| c(n) |を用いる
        For lb = 0 To mp2 - 1
            ' Bin 0 gives the mean of the samples. Only bins below mp/2 are kept, because the
            ' upper half mirrors them for real input.
            wc = ws1(lb + 1) / mp
            ss = ws2(lb + 1) / mp
            ftdata(lb) = Math.Sqrt(wc * wc + ss * ss)
        Next

    End Sub

    ''' <summary>
    ''' Direct sum over all samples for each of the first mp/2 frequencies. It works for any sample
    ''' count, not only powers of two, and the cost grows with mp squared.
    ''' </summary>
    Private Sub FourierCalc(ByVal mp As Integer, ByRef fdata() As Single, ByRef ftdata() As Single)
        'フーリエ係数の計算

        Dim CalT1 As String = ""
        Dim Jamp, Lend, J1, Nstep, Jcos, I As Integer
        Dim Acs, Asn, AU As Single

        Lend = mp / 2
        Nstep = CInt(Lend / 10.0)
        J1 = 1
        For Jamp = 0 To Lend - 1
            Acs = 0
            Asn = 0
            For I = 0 To mp - 1
                Jcos = (Jamp * I) Mod mp
                AU = 2 * PI * Jcos / mp
                Acs += fdata(I) * Math.Cos(AU)
                Asn -= fdata(I) * Math.Sin(AU)
            Next
            Acs /= mp
            Asn /= mp

            ftdata(Jamp) = Math.Sqrt(Acs * Acs + Asn * Asn)

            If J1 = Nstep Then
                TimCal(1, CalT1)
                Label8.Text = "周波数No." + Str(Jamp) + "  " + CalT1
                ' Moves the bar from 20 toward 90 over the Lend frequencies. As in FFTCalc, Lend
                ' below 5 makes Nstep 0 and turns updates off.
                ProgressBar1.Value = 2 * 10 + 7 * (Jamp + 1) * 10 / Lend
                J1 = 1
                Application.DoEvents()
            Else
                J1 += 1
            End If
        Next

    End Sub

    Private Sub InitialSet()
        '初期値および初期の配列宣言

        Dim N, M As Integer

        ' The 0.1 guards against a quotient that falls just below a whole number. TimeStart = 0.5
        ' with Dt = 0.01 gives 50 even if the division yields 49.9999.
        N1 = Int(TimeStart / Dt + 0.1)
        If KindFT = 0 Then
            N2 = Int(TimeEnd / Dt + 0.1)
        Else
            M = Int(TimeEnd / Dt + 0.1)
            ' The FFT window keeps the largest power of two that fits. N1 = 0 and M = 1000 give
            ' 1001 samples, so N = 9 and N2 = 511, which is 512 samples.
            N = Int(Math.Log(M - N1 + 1) / Math.Log(2))
            N2 = N1 + 2 ^ N - 1   'FFTのとき、指定時間間隔内で分析時刻数が二のべき乗となる終了時刻を算出
        End If

        N = N2 - N1     '時刻数－１
        ' Every array has N2-N1+1 elements. The spectra only use the lower half.
        ReDim Fdata1(N), Fdata2(N), Fdata3(N)
        ReDim FTdata1(N), FTdata2(N), FTdata3(N)
        ReDim SpectR1(N), SpectR2(N), SpectR3(N)

    End Sub

    ''' <summary>
    ''' Leaves SwK open so that the caller can append its END line. CalcRes collects the report
    ''' heading and the first ten spectrum rows for the closing message box.
    ''' </summary>
    Private Sub ResFileU()
        'ファイル出力処理

        Dim A As String       'ファイル出力用文字列
        Dim B As String       'ファイル出力用文字列
        Dim TimeE As Single   '分析終了時刻
        Dim Freq As Single    '周波数データ
        Dim FreqI As Single   '各周波数
        Dim I, J, K, NT As Integer

        NT = N2 - N1 + 1
        K = NT / 2

        '応答項目数の記録
        If Ntype < 3 Then
            J = Ndim
        Else
            J = NvarPD(NPgraph)
        End If

        'ファイルのオープン
        SwK = New StreamWriter(Fgraph)  '出力用ファイル・オープン

        '解析タイトルの出力
        A = "＜＜部材３Ｄ振動応答の変位の周波数分析＞＞"
        SwK.WriteLine(A)
        SwK.WriteLine(Title)
        A = "［入力データファイル］," + Fm
        SwK.WriteLine(A)
        A = "［解析結果ファイル］," + Fy
        SwK.WriteLine(A)
        If KindFT = 0 Then
            A = "DFT（基本）"
        Else
            A = "FFT（高速）"
        End If
        A = "［計算方法］," + A
        SwK.WriteLine(A)

        A = "節点番号," + Str(NPgraph)
        SwK.WriteLine(A)
        A = "開始時刻No.、開始時刻," + Str(N1) + "," + Str(TimeStart)
        SwK.WriteLine(A)

        ' The end time comes from the sample count, so with FFT it reports the shortened window.
        ' For example, 0 to 10 s at Dt = 0.01 becomes 1024 samples, ending at 10.23 s.
        TimeE = TimeStart + Dt * (NT - 1)

        A = "終了時刻No.、終了時刻," + Str(N2) + "," + Str(TimeE)
        SwK.WriteLine(A)

        B = "------------------------------------------------------------"
        SwK.WriteLine(B)
        A = "＜結果データ（絶対値）＞"
        SwK.WriteLine(A)
        CalcRes = A

        A = "No.、周波数、δXスペクトル、δYスペクトル、δZスペクトル"
        SwK.WriteLine(A)
        CalcRes += vbNewLine + A

        ' The frequency step is one over the sample count times the step; Dt = 0.01 and 512
        ' samples give 1 / 5.12 ≈ 0.195 Hz.
        Freq = 1 / (Dt * NT)
        For I = 0 To K - 1
            FreqI = Freq * I
            A = Str(I) + ",  " + Str(FreqI)
            A += ",  " + Str(FTdata1(I))
            A += ",  " + Str(FTdata2(I))
            A += ",  " + Str(FTdata3(I))
            SwK.WriteLine(A)
            If I < 10 Then CalcRes += Cr + A
        Next
        If K > 9 Then CalcRes += Cr + "以下省略"

        SwK.WriteLine(B)
        A = "＜結果データ（相対比）＞"
        SwK.WriteLine(A)

        A = "No.、周波数、δXスペクトル比、δYスペクトル比、δZスペクトル比"
        SwK.WriteLine(A)
        For I = 0 To K - 1
            FreqI = Freq * I
            A = Str(I) + ",  " + Str(FreqI)
            A += ",  " + Str(SpectR1(I))
            A += ",  " + Str(SpectR2(I))
            A += ",  " + Str(SpectR3(I))
            SwK.WriteLine(A)
        Next

        SwK.WriteLine(B)
        SwK.WriteLine("＜最大値データ＞")
        Select Case KDirMax
            Case 1
                A = "No.、周波数、δXスペクトル"
            Case 2
                A = "No.、周波数、δYスペクトル"
            Case 3
                A = "No.、周波数、δZスペクトル"
        End Select
        SwK.WriteLine(A)
        ' The peak's frequency uses the same step as the tables: bin KFTNum times 1/(Dt*NT).
        FreqI = Freq * KFTNum
        A = Str(KFTNum) + ",  " + Str(FreqI)
        A += ",  " + Str(FTmax)
        SwK.WriteLine(A)

    End Sub

    ''' <summary>
    ''' The peak search starts at bin 1, so the mean in bin 0 never becomes the peak. Ties keep the
    ''' earlier bin, and within a bin X wins over Y and Y over Z. Ratios are then formed for bins 0
    ''' to np-1, so bin 0 can exceed 1.
    ''' </summary>
    Private Sub StandardCalc(ByVal np As Integer)
        '相対比計算

        Dim I As Integer
        Dim Fmax, F1min As Single

        Fmax = 0.0
        For I = 1 To np - 1
            If FTdata1(I) > Fmax Then
                Fmax = FTdata1(I)
                KDirMax = 1
                KFTNum = I
                FTmax = Fmax
            End If
            If FTdata2(I) > Fmax Then
                Fmax = FTdata2(I)
                KDirMax = 2
                KFTNum = I
                FTmax = Fmax
            End If
            If FTdata3(I) > Fmax Then
                Fmax = FTdata3(I)
                KDirMax = 3
                KFTNum = I
                FTmax = Fmax
            End If
        Next

        ' Amplitudes at or below 1e-5 of the peak become 0; a peak of 2.0 zeroes anything up to
        ' 2.0E-5. Without a peak above zero frequency, all ratios stay 0 and nothing is divided.
        F1min = Fmax * 1.0E-5
        If Fmax = 0 Then Exit Sub
        For I = 0 To np - 1
            If FTdata1(I) > F1min Then
                SpectR1(I) = FTdata1(I) / Fmax
            Else
                SpectR1(I) = 0
            End If
            If FTdata2(I) > F1min Then
                SpectR2(I) = FTdata2(I) / Fmax
            Else
                SpectR2(I) = 0
            End If
            If FTdata3(I) > F1min Then
                SpectR3(I) = FTdata3(I) / Fmax
            Else
                SpectR3(I) = 0
            End If
        Next
    End Sub


#Region "フォームのメニュー処理"
    Private Sub Bars3VRPosF_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim B As String = "", C As String
        '初期設定

        ProgressBar1.Visible = False
        TextBox1.Text = Str(NPgraph)
        TimeStart = 0.0
        TextBox3.Text = Str(TimeStart)          '分析開始時刻
        TextBox4.Text = Str(TimeMax)            '分析終了時刻
        ' Ndt only feeds the label. TimeMax = 10 with Dt = 0.02 gives time numbers 0 to 500.
        Dt = DTime * Nstep                      '時間刻み換算
        Ndt = Int(TimeMax / Dt + 0.1)

        C = "計算時間は0～" + Str(TimeMax) + "。" + vbNewLine
        C += "時間間隔は" + Str(Dt) + "で、時刻点数は0～" + Str(Ndt) + "。"
        Label6.Text = C

        Label8.Text = ""
        KindFT = 0
        RadioButton1.Checked = True

        '-----結果ファイルの指定-----
        FileName(Fm, B)        '入力データファイル名→B
        ' The report name is the input file's base name with -FT.txt added; the text box lets the
        ' user change it.
        Fgraph = B & "-FT.txt"          '周波数分析結果用ファイル名、結果チェックのためテキスト形式
        TextBox2.Text = Fgraph          '周波数分析結果用ファイル名

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '処理実行

        Dim T1 As String
        Dim CalT1 As String = "", CalT2 As String
        Dim NT As Integer

        '指定節点の決定
        NPgraph = Val(TextBox1.Text)
        ' Val gives 0 for text that is not a number, so such input fails the lower bound.
        If NPgraph < 1 Or NPgraph > Npoint Then
            T1 = "節点番号が間違っています！"
            MsgBox(T1, MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End If

        '結果ファイルの指定
        Fgraph = TextBox2.Text

        '時間区間の指定
        TimeStart = Val(TextBox3.Text)
        TimeEnd = Val(TextBox4.Text)
        If TimeStart < 0 Or TimeStart > TimeMax Then
            T1 = "開始時刻が間違っています！"
            MsgBox(T1, MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End If
        If TimeEnd <= 0 Or TimeEnd > TimeMax Then
            T1 = "終了時刻が間違っています！"
            MsgBox(T1, MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End If

        ' Requiring start < end guarantees at least two samples in the window.
        If TimeStart >= TimeEnd Then
            T1 = "終了時刻が開始時刻以下となっています！"
            MsgBox(T1, MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End If

        '計算方法
        If RadioButton1.Checked = True Then
            KindFT = 0
        Else
            KindFT = 1
        End If

        TimCal(0, CalT1)
        T1 = "計算開始   " + CalT1
        Label8.Text = T1
        Application.DoEvents()

        '初期値および初期値配列宣言
        InitialSet()

        '解析結果ファイルから指定節点の座標とその位置の変位をデータ記録する処理
        CfileInput2U()

        TimCal(1, CalT1)
        Label8.Text = "解析結果ﾃﾞｰﾀの読込み完了  " + CalT1
        ProgressBar1.Value = 2 * 10
        Application.DoEvents()

        'フーリエ係数の計算 
        NT = N2 - N1 + 1
        If KindFT = 0 Then  'フーリエ係数の計算（DFT)
            FourierCalc(NT, Fdata1, FTdata1)
            FourierCalc(NT, Fdata2, FTdata2)
            FourierCalc(NT, Fdata3, FTdata3)
        Else
            FFTCalc(NT, Fdata1, FTdata1)
            FFTCalc(NT, Fdata2, FTdata2)
            FFTCalc(NT, Fdata3, FTdata3)
        End If

        '位置の変位の相対比
        NT = NT / 2
        StandardCalc(NT)

        'ファイル出力処理
        ResFileU()

        'ファイルクローズ
        TimCal(1, CalT1)
        CalT2 = "END   " + CalT1
        ' Appends to the writer that ResFileU opened. This line must run before the close.
        SwK.WriteLine(CalT2)
        SwK.Close()

        Label8.Text = CalT2
        ProgressBar1.Value = 10 * 10

        T1 = "周波数分析のデータをファイル出力しました。"
        T1 += vbNewLine + CalcRes
        Me.BringToFront() '表示ウィンドウを最前面に
        MsgBox(T1, MsgBoxStyle.OkOnly, "計算確認")
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '処理中止
        Me.Close()
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '出力ファイルの指定

        Dim S1 As String

        ' Reset before the dialog opens. Only the FileOk handler sets it, so a cancel keeps the
        ' current Fgraph.
        KfileOK = 0

        S1 = "すべてのファイル(*.*)|*.*|グラフ用ファイル(*."
        SaveFileDialog1.Filter = S1 & "txt)|*.txt"
        ' The filter index is 1-based, so 2 selects the text file filter.
        SaveFileDialog1.FilterIndex = 2 'グラフ用ファイルにしておく
        SaveFileDialog1.FileName = Fgraph
        SaveFileDialog1.CreatePrompt = True         '新規ファイル作成可能
        SaveFileDialog1.OverwritePrompt = True      '上書きを許可
#Disable Warning
        SaveFileDialog1.ShowDialog()
#Enable Warning
        If KfileOK > 0 Then
            Fgraph = SaveFileDialog1.FileName
            TextBox2.Text = Fgraph
        End If
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1     '入出力ファイルの指定完了フラグ

    End Sub
#End Region

End Class
