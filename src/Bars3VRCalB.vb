''' <summary>
''' 振動応答計算（バッチ処理）。複数の解析データファイルを、Bars3VRCal2 の条件欄で一度に
''' 決めた条件で順に計算する。各ファイルは Bars3VRCalc と同じく読み込み・検査し、結果ファイル名は
''' 入力ファイル名＋".rep"。KindBatch = 1 の Bars3VRCal3 は終了メッセージを出さず Kfinish = 1 とする。
''' </summary>
Public Class Bars3VRCalB

    Private Sub Bars3VRCalB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label2.Text = ""
        Label3.Text = "計算結果ﾌｧｲﾙは各入力ﾌｧｲﾙ名＋.rep"
        Label4.Text = "各ファイルの解析種類に応じた条件を使います。"
        GroupBox2.Enabled = True
        GroupBox3.Enabled = True
    End Sub

    ''' <summary>
    ''' Marks that the dialog closed through OK; Button3 clears KfileOK before showing it, so a
    ''' cancelled dialog leaves the file list unchanged.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        OpenFileDialog1.ShowDialog()
        ' Each chosen file name becomes one line of TextBox8, and StartCalc walks those lines in
        ' order.
        If KfileOK > 0 Then TextBox8.Lines = OpenFileDialog1.FileNames
    End Sub

    ''' <summary>一覧のファイルを順に計算し、最後に各ファイルの結果を一つのメッセージで示す。</summary>
    Protected Overrides Sub StartCalc()
        Dim Errmsg As String = "", Ecap As String = "", fname As String = "", res As String = ""
        Dim dtimeb As Single
        ' If ParamSet returns False, the run stops before any file is read and no report is shown.
        If Not ParamSet(0, 1) Then Exit Sub
        ' DTime is saved once here and restored before each file, so every file starts from the
        ' same value whatever the previous file's calculation left in it.
        dtimeb = DTime
        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = False
        For Each f As String In TextBox8.Lines
            ' Blank lines are skipped and get no line in the report.
            If f.Trim() = "" Then Continue For
            Fm = f.Trim()
            ' FileName gives the input name without its extension, so "…\frameVR.dat" gives the
            ' result file "…\frameVR.rep".
            FileName(Fm, fname)
            Fy = fname & ".rep"
            ' A file that DfileInputU does not take keeps no structure file name, so the
            ' structure read refuses it.
            Fstruct = ""
            ' When DataRead fails, the message it left in Errmsg goes into the report line for
            ' this file.
            If Bars3VRCalc.DataRead(Errmsg, Ecap) Then
                DTime = dtimeb
                ' Kfinish is cleared first, so a file counts as finished only if the Cal3 run sets
                ' it to 1 before Show returns; an exception from Cal3 is swallowed and leaves it
                ' at 0.
                Kfinish = 0
                Try
                    Dim Cal3 As New Bars3VRCal3
                    Cal3.Show()
                Catch
                End Try
                If Kfinish = 1 Then Errmsg = "計算終了" Else Errmsg = "計算が終了しませんでした。"
            End If
            ' Each line is "full path : result", for example "…\frame.txt : 構造データファイルを読み込めません！".
            res = res & Fm & " : " & Errmsg & vbCrLf
        Next
        MsgBox(res, MsgBoxStyle.OkOnly, "バッチ処理の結果")
        Me.Close()
    End Sub

End Class
