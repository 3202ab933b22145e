' Form that takes an input data file path and a result file path, checks that both open, loads
' them through the shared input routines and prepares the time-series displacement arrays. It then
' either opens another post-processing form or handles the result file itself, according to
' KindPost. For KindPost 7, ResDataKeyDisp copies the main maximum-value blocks into CalcRes and
' offers them for the clipboard. For KindPost 6, ResDataTreat finds the largest magnitudes, passes
' them to RoundPrep, and ResFileMakeU rewrites the file through RoundTreat into a buffer that is
' copied to the chosen path. The dialog buttons and the FileOk handlers share KfileOK: it is
' cleared before each dialog and set to 1 only when the user accepts.
Imports System.IO
Public Class Bars3VRPost
    ''' <summary>
    ''' Number of output steps, set by ResDataTreat and used by ResFileMakeU as the upper bound of a
    ''' loop from 0, so that loop runs Nout + 1 times; it must be set before ResFileMakeU runs.
    ''' </summary>
    Dim Nout As Integer
    ''' <summary>
    ''' Builds CalcRes from the file named by Fy: its second line, then the marker and rows of the
    ''' load and displacement maxima, then the marker and rows of the stress maxima; shows it in a
    ''' Yes/No box and copies only CalcRes when Yes is chosen.
    ''' </summary>
    Private Sub ResDataKeyDisp()
        Dim line As String = ""
        Dim ndata, i As Integer
        Dim sr1 As New StreamReader(Fy)

        ' The first line is skipped; the second becomes Title and starts CalcRes.
        line = sr1.ReadLine
        Title = sr1.ReadLine
        CalcRes = Title
        ' The search compares the whole line text with the marker, and the matching marker is kept
        ' in the output as the block heading.
        Do
            line = sr1.ReadLine
        Loop Until line = "＜振動外力と変位の最大値データ＞"
        CalcRes = CalcRes & Cr & line
        Select Case Ntype
            Case 1
                ' Line counts after each marker depend on Ntype and must match the file layout.
                ' This block has at most 9 lines for Ntype 1 and 12 otherwise, with three load
                ' rows. The stress block has 11 or 22.
                ndata = 2 + 6 + 1
            Case Else
                ndata = 2 + 9 + 1
        End Select

        For i = 1 To ndata
            line = sr1.ReadLine
            ' Fewer load rows than three end the block early, at the separator line.
            If line.StartsWith("---") Then Exit For
            CalcRes = CalcRes & Cr & line
        Next i

        ' Lines between the first block and the stress marker are read and dropped.
        Do
            line = sr1.ReadLine
        Loop Until line = "＜応力・軸力等の最大・最小値データ＞"
        CalcRes = CalcRes & Cr & line
        Select Case Ntype
            Case 1
                ndata = 1 + 10
            Case Else
                ndata = 1 + 21
        End Select

        ' Unlike the first block, every stress row is copied without a separator check.
        For i = 1 To ndata
            line = sr1.ReadLine
            CalcRes = CalcRes & Cr & line
        Next i
        ' A trailing Cr ends the text that is shown and copied.
        CalcRes = CalcRes & Cr
        sr1.Close()

        '
        'クリップボードにコピー
        '
        Const strClipboard As String = "クリップボードにコピーしますか？"
        Const strCaption As String = "解析結果の主要値表示"
        ' The question is added only to the displayed text, so CalcRes goes to the clipboard
        ' without it.
        Dim strComplete As String = CalcRes & Cr & Cr & strClipboard

        ' Choosing No leaves the clipboard unchanged.
        Select Case MsgBox(strComplete, MsgBoxStyle.YesNo, strCaption)
            Case MsgBoxResult.Yes

                Clipboard.SetData(DataFormats.Text, CalcRes)
        End Select
    End Sub
    ''' <summary>
    ''' Scans the maximum-value sections of the result file into five magnitude groups, valmax(1) to
    ''' valmax(5). Each group is scaled by ratio and passed to RoundPrep, which fills Nketa and Naft
    ''' for it. Nout is also set from the parameter section. When the save dialog is accepted,
    ''' ResFileMakeU writes the rounded copy.
    ''' </summary>
    Private Sub ResDataTreat()
        Dim line, fstr, msg As String
        Dim icol, ipara As Integer
        ' Only indexes 1 to 5 are used, matching valmax; index 0 stays 0.
        Dim Nketa(5) As Integer
        Dim Naft(5) As Integer
        Dim valuei, valuej, ratio, absval As Single
        Dim valmax(5) As Single
        Dim strary() As String
        ' Each maximum is multiplied by ratio before RoundPrep; for example, 2500 becomes 0.0025.
        ratio = 1.0E-06 '小数点第1位以下を丸める
        line = ""
        Using sr1 As New StreamReader(Fy)
            Do
                line = sr1.ReadLine
            Loop Until line = "＜パラメーター条件＞"
            ' With KAnal 0, the step count is derived from the first, second and fourth rows after
            ' the marker; otherwise it is the second field of the second row, taken as read.
            If KAnal = 0 Then
                line = sr1.ReadLine
                strary = line.Split(",")
                ' Parameter rows are comma separated, and the value is the second field.
                valuei = CSng(strary(1))
                line = sr1.ReadLine
                strary = line.Split(",")
                valuej = CSng(strary(1))
                line = sr1.ReadLine
                line = sr1.ReadLine
                strary = line.Split(",")
                icol = CInt(strary(1))
                ' The 0.001 keeps a quotient such as 999.9996 from truncating to 999. The division by
                ' icol is rounded up, since the last step is written even off the icol grid.
                ' Example: 10 / 0.01 gives 1000, and icol 4 gives Nout 250. With icol 6, 166.67
                ' becomes 167, and 1 / 0.01 with icol 30 gives 4.
                Nout = -Int(-Int(valuei / valuej + 0.001) / icol)
            Else
                line = sr1.ReadLine
                line = sr1.ReadLine
                strary = line.Split(",")
                Nout = CInt(strary(1))

            End If
            '変位
            valmax(1) = 0.0
            valmax(2) = 0.0
            ' Only the first field is compared, so the row is found whatever values follow the
            ' label.
            Do
                line = sr1.ReadLine
                strary = line.Split(",")
            Loop Until strary(0) = "全δ"
            valuej = CSng(strary(1))
            valmax(1) = valuej
            ' For Ntype above 1, the three rows after 全δ are skipped and the next three are
            ' scanned; for Ntype 1, valmax(2) stays 0.
            If Ntype > 1 Then
                'Ｆvx,Fvy,Fvz
                For icol = 1 To 3
                    line = sr1.ReadLine
                Next icol
                For icol = 1 To 3
                    line = sr1.ReadLine
                    strary = line.Split(",")
                    valuej = CSng(strary(1))
                    absval = Math.Abs(valuej)
                    If absval > valmax(2) Then
                        valmax(2) = absval
                    End If
                Next icol
            End If

            '応力等
            Do
                line = sr1.ReadLine
            Loop Until line = "注）正負の最大、最小。"
            line = sr1.ReadLine
            valmax(3) = 0.0
            valmax(4) = 0.0
            valmax(5) = 0.0
            ' For Ntype below 2, rows 1, 2 and 9 go to valmax(3) and rows 3 to 8 go to valmax(4);
            ' absolute values 5 and 12 on rows 1 and 2 and 7 on row 9 give valmax(3) 12.
            If Ntype < 2 Then
                For icol = 1 To 9
                    line = sr1.ReadLine
                    strary = line.Split(",")
                    valuej = CSng(strary(1))
                    absval = Math.Abs(valuej)
                    If icol <= 2 Or icol = 9 Then
                        If absval > valmax(3) Then
                            valmax(3) = absval
                        End If
                    Else
                        If absval > valmax(4) Then
                            valmax(4) = absval
                        End If
                    End If
                Next icol
                ' Group 2 is skipped here because valmax(2) is still 0 for these Ntype values, and
                ' group 5 is never filled; their Nketa and Naft entries stay 0.
                For icol = 1 To 4
                    If icol <> 2 Then
                        valuei = valmax(icol) * ratio
                        RoundPrep(Nketa(icol), Naft(icol), valuei)
                    End If
                Next icol
            Else
                ' For other Ntype, rows 1, 2 and 15 to 20 go to valmax(3), rows 3 to 8 to
                ' valmax(4) and rows 9 to 14 to valmax(5); all five groups then go to RoundPrep.
                For icol = 1 To 20
                    line = sr1.ReadLine
                    strary = line.Split(",")
                    valuej = CSng(strary(1))
                    absval = Math.Abs(valuej)
                    If icol <= 2 Or icol >= 15 Then
                        If absval > valmax(3) Then
                            valmax(3) = absval
                        End If
                    ElseIf icol >= 3 And icol <= 8 Then
                        If absval > valmax(4) Then
                            valmax(4) = absval
                        End If
                    Else
                        If absval > valmax(5) Then
                            valmax(5) = absval
                        End If
                    End If
                Next icol
                For icol = 1 To 5
                    valuei = valmax(icol) * ratio
                    RoundPrep(Nketa(icol), Naft(icol), valuei)
                Next icol
            End If

        End Using

        ' Cleared so that after ShowDialog it is 1 only if SaveFileDialog1_FileOk ran.
        KfileOK = 0
        fstr = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        SaveFileDialog1.Filter = fstr & "rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        ' The dialog starts at the result file's own path, and OverwritePrompt asks before an
        ' existing file is replaced.
        SaveFileDialog1.FileName = Fy
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Dim Fx As String = SaveFileDialog1.FileName
            ' Writing to a buffer lets Fx be the same path as Fy, since ResFileMakeU still has Fy
            ' open for reading while it writes.
            Dim Fz = DirOpen & "ResFileBuf.dat"
            ResFileMakeU(Fy, Fz, Nketa, Naft)
            ' File.Copy without the overwrite flag throws if the target exists, so the old file is
            ' removed first.
            If File.Exists(Fx) Then
                File.Delete(Fx)
            End If
            File.Copy(Fz, Fx)
            File.Delete(Fz)
            msg = "端数処理した解析結果のファイル出力が終了しました。"
            MsgBox(msg, MsgBoxStyle.OkOnly, "ファイル出力理完了")
        End If

    End Sub
    ''' <summary>
    ''' Copies fyy to fxx line by line in the same order. Numeric rows are split, each value is
    ''' passed through RoundTreat with the kind and nx entries of its group, and the row is rebuilt;
    ''' heading lines are copied unchanged. How many rows each section has comes from Nout, NPvib,
    ''' Ndim, Npoint, Nelem, Nbound, Ntype and NvarPD, so these must match the file for the reads to
    ''' stay aligned.
    ''' </summary>
    Private Sub ResFileMakeU(ByVal fyy As String, ByVal fxx As String, ByVal kind() As Integer, ByVal nx() As Integer)
        Dim line As String = ""
        Dim icol, i, N, i1, i2, i3 As Integer
        Dim itemp As Single
        Dim strary() As String
        ' Header lines are copied up to and including the load data marker.
        Using sr2 As New StreamReader(fyy), sw2 As New StreamWriter(fxx)
            Do
                line = sr2.ReadLine
                sw2.WriteLine(line)
            Loop Until line = "＜振動外力データ＞"
            ' One pass for each step, 0 to Nout; every step after the first starts with two extra
            ' heading lines.
            For N = 0 To Nout
                If N > 0 Then
                    For i = 1 To 2
                        line = sr2.ReadLine
                        sw2.WriteLine(line)
                    Next i
                End If
                line = sr2.ReadLine
                sw2.WriteLine(line)
                ' A step whose line is "  なし" has no load rows; otherwise NPvib rows follow.
                If line <> "  なし" Then
                    For i = 1 To NPvib
                        line = sr2.ReadLine
                        strary = line.Split(",")
                        itemp = CSng(strary(0))
                        icol = CInt(strary(1))
                        ' Str gives non-negative numbers a leading space; fields are joined with a
                        ' comma and two spaces, and the first two fields are not rounded.
                        line = Str(itemp) + ",  " & Str(icol)
                        For i1 = 1 To Ndim
                            itemp = CSng(strary(i1 + 1))
                            ' Load values are rounded only when KAnal is 1; otherwise they are
                            ' just reformatted. Components 1 to 3 use group 4 and the rest use
                            ' group 5.
                            If KAnal = 1 Then
                                If i1 <= 3 Then
                                    RoundTreat(kind(4), nx(4), itemp)
                                Else
                                    RoundTreat(kind(5), nx(5), itemp)
                                End If
                            End If
                            line = line & ",  " & Str(itemp)
                        Next i1
                        sw2.WriteLine(line)
                    Next i
                End If
                For i = 1 To 2
                    line = sr2.ReadLine
                    sw2.WriteLine(line)
                Next i
                '
                'セットごとの節点ループ
                '
                For i1 = 1 To Npoint
                    line = sr2.ReadLine
                    strary = line.Split(",")
                    itemp = CSng(strary(0))
                    icol = CInt(strary(1))
                    line = Str(itemp) + ",  " & Str(icol)
                    If Ntype < 3 Then
                        i2 = Ndim
                    Else
                        i2 = NvarPD(i1)
                    End If
                    For i3 = 1 To i2
                        itemp = CSng(strary(i3 + 1))
                        If i3 <= 3 Then
                            RoundTreat(kind(1), nx(1), itemp)
                        Else
                            RoundTreat(kind(2), nx(2), itemp)
                        End If
                        line = line & ",  " & Str(itemp)
                    Next i3
                    sw2.WriteLine(line)
                Next i1
                For i = 1 To 3
                    line = sr2.ReadLine
                    sw2.WriteLine(line)
                Next i
                '
                'セットごとの部材ループ
                '
                For i1 = 1 To Nelem
                    For i2 = 1 To 2
                        line = sr2.ReadLine
                        strary = line.Split(",")
                        itemp = CSng(strary(0))
                        icol = CInt(strary(1))
                        line = Str(itemp) + ",  " & Str(icol)
                        icol = CInt(strary(2))
                        line = line & ",  " & Str(icol)
                        itemp = CSng(strary(3))
                        RoundTreat(kind(3), nx(3), itemp)
                        line = line & ",  " & Str(itemp)

                        '軸方向応力度
                        For i3 = 1 To 3
                            itemp = CSng(strary(i3 + 3))
                            RoundTreat(kind(4), nx(4), itemp)
                            line = line & ",  " & Str(itemp)
                        Next i3
                        ' Ntype 1 rows end with one field in group 3; other rows carry three
                        ' fields in group 5 and six in group 3, so they have 16 fields in all.
                        If Ntype = 1 Then
                            itemp = CSng(strary(7))
                            RoundTreat(kind(3), nx(3), itemp)
                            line = line & ",  " & Str(itemp)
                        Else

                            '曲げモーメント()
                            ' My(i)
                            For i3 = 1 To 3
                                itemp = CSng(strary(i3 + 6))
                                RoundTreat(kind(5), nx(5), itemp)
                                line = line & ",  " & Str(itemp)
                            Next i3
                            ' Mz(i) 
                            For i3 = 1 To 6
                                itemp = CSng(strary(i3 + 9))
                                RoundTreat(kind(3), nx(3), itemp)
                                line = line & ",  " & Str(itemp)
                            Next i3
                        End If
                        sw2.WriteLine(line)
                    Next i2
                Next i1

                For i = 1 To 3
                    line = sr2.ReadLine
                    sw2.WriteLine(line)
                Next i

                '
                '節点ごとの自由度ループ
                '
                For i1 = 1 To Npoint
                    line = sr2.ReadLine
                    strary = line.Split(",")
                    itemp = CSng(strary(0))
                    icol = CInt(strary(1))
                    line = Str(itemp) + ",  " & Str(icol)
                    If Ntype < 3 Then
                        i2 = Ndim
                    Else
                        i2 = NvarPD(i1)
                    End If
                    For i3 = 1 To i2
                        itemp = CSng(strary(i3 + 1))
                        If i3 <= 3 Then
                            RoundTreat(kind(4), nx(4), itemp)
                        Else
                            RoundTreat(kind(5), nx(5), itemp)
                        End If
                        line = line & ",  " & Str(itemp)
                    Next i3
                    sw2.WriteLine(line)
                Next i1
                For i = 1 To 3
                    line = sr2.ReadLine
                    sw2.WriteLine(line)
                Next i

                '境界条件データ
                '
                If Ntype = 1 Then
                    i2 = 3
                Else
                    i2 = 6
                End If
                For i1 = 1 To Nbound
                    line = sr2.ReadLine
                    strary = line.Split(",")
                    itemp = CSng(strary(0))
                    icol = CInt(strary(1))
                    line = Str(itemp) + ",  " & Str(icol)
                    For i3 = 1 To i2
                        itemp = CSng(strary(i3 + 1))
                        If i3 <= 3 Then
                            RoundTreat(kind(4), nx(4), itemp)
                        Else
                            RoundTreat(kind(5), nx(5), itemp)
                        End If
                        line = line & ",  " & Str(itemp)
                    Next i3
                    sw2.WriteLine(line)
                Next i1
                ' One closing line ends each step.
                line = sr2.ReadLine
                sw2.WriteLine(line)
            Next N
            '
            '有効振動外力データ(KAnal=1)
            '
            If KAnal = 1 Then
                For i = 1 To 3
                    line = sr2.ReadLine
                    sw2.WriteLine(line)
                Next i
            End If

            '
            '変位(KAnal=1 or 0)
            '
            For i = 1 To 3
                line = sr2.ReadLine
                sw2.WriteLine(line)
            Next i
            ' Reads up to 7 labelled rows and stops after the 全δ row. 全δ uses group 1, the Ｆvx,
            ' Ｆvy and Ｆvz rows use group 4, and any other label uses group 5.
            For i = 1 To 7
                line = sr2.ReadLine
                strary = line.Split(",")
                itemp = CSng(strary(1))
                If strary(0) = "全δ" Then
                    RoundTreat(kind(1), nx(1), itemp)
                ElseIf strary(0) = "Ｆvx" Or strary(0) = "Ｆvy" Or strary(0) = "Ｆvz" Then
                    RoundTreat(kind(4), nx(4), itemp)
                Else '復元力
                    RoundTreat(kind(5), nx(5), itemp)
                End If
                line = strary(0) & ",  "
                ' Len counts characters, so "全δ,  " is 5 long and gets 5 spaces; the value then
                ' starts at character 11, the integer at 31 and the last value at 43.
                line = line & Space(10 - Len(line)) & Str(itemp) & ",  "
                icol = CInt(strary(2))
                line = line & Space(30 - Len(line)) & Str(icol) & ",  "
                itemp = CSng(strary(3))
                line = line & Space(42 - Len(line)) & Str(itemp)
                sw2.WriteLine(line)
                If strary(0) = "全δ" Then
                    Exit For
                End If
            Next i
            ' Ndim component rows follow; the first three use group 1 and the rest group 2, padded
            ' the same way.
            For i = 1 To Ndim
                line = sr2.ReadLine
                strary = line.Split(",")
                itemp = CSng(strary(1))
                If i <= 3 Then
                    RoundTreat(kind(1), nx(1), itemp)
                Else
                    RoundTreat(kind(2), nx(2), itemp)
                End If
                line = strary(0) & ",  "
                line = line & Space(10 - Len(line)) & Str(itemp) & ",  "
                icol = CInt(strary(2))
                line = line & Space(30 - Len(line)) & Str(icol) & ",  "
                itemp = CSng(strary(3))
                line = line & Space(42 - Len(line)) & Str(itemp)
                sw2.WriteLine(line)
            Next i
            ' Four heading lines come before the stress rows, matching the note line and the line
            ' after it that ResDataTreat skips.
            For i = 1 To 4
                line = sr2.ReadLine
                sw2.WriteLine(line)
            Next i
            ' Stress rows use the same row-to-group split as ResDataTreat, so each value is
            ' rounded with the group whose maximum set its precision; the wider padding at 12, 32,
            ' 44 and 56 fits two integer fields.
            If Ntype = 1 Then
                For i = 1 To 9
                    line = sr2.ReadLine
                    strary = line.Split(",")
                    itemp = CSng(strary(1))
                    If i <= 2 Or i = 9 Then
                        RoundTreat(kind(3), nx(3), itemp)
                    Else
                        RoundTreat(kind(4), nx(4), itemp)
                    End If
                    line = strary(0) & ",  "
                    line = line & Space(12 - Len(line)) & Str(itemp) & ",  "
                    icol = CInt(strary(2))
                    line = line & Space(32 - Len(line)) & Str(icol) & ",  "
                    icol = CInt(strary(3))
                    line = line & Space(44 - Len(line)) & Str(icol) & ",  "
                    itemp = CSng(strary(4))
                    line = line & Space(56 - Len(line)) & Str(itemp)
                    sw2.WriteLine(line)
                Next i
            Else
                For i = 1 To 20
                    line = sr2.ReadLine
                    strary = line.Split(",")
                    itemp = CSng(strary(1))
                    If i <= 2 Or i >= 15 Then
                        RoundTreat(kind(3), nx(3), itemp)
                    ElseIf i > 2 And i < 9 Then
                        RoundTreat(kind(4), nx(4), itemp)
                    Else
                        RoundTreat(kind(5), nx(5), itemp)
                    End If
                    line = strary(0) & ",  "
                    line = line & Space(12 - Len(line)) & Str(itemp) & ",  "
                    icol = CInt(strary(2))
                    line = line & Space(32 - Len(line)) & Str(icol) & ",  "
                    icol = CInt(strary(3))
                    line = line & Space(44 - Len(line)) & Str(icol) & ",  "
                    itemp = CSng(strary(4))
                    line = line & Space(56 - Len(line)) & Str(itemp)
                    sw2.WriteLine(line)
                Next i
            End If
            ' The line after the stress rows is the last one written to fxx.
            line = sr2.ReadLine
            sw2.WriteLine(line)
        End Using
    End Sub

    ''' <summary>
    ''' Each path is opened once and closed to check that it can be read before any parsing; the
    ''' first failure names the file and ends the handler.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim msg As String
        Fm = TextBox1.Text
        Fy = TextBox2.Text
        Dim line As String
        For i = 1 To 2
            If i = 1 Then
                line = Fm
            Else
                line = Fy
            End If
            Try
                Dim sr1 As New StreamReader(line)
                sr1.Close()
            Catch
                If i = 1 Then
                    msg = "入力"
                Else
                    msg = "結果"
                End If
                KfileOK = 0
                msg = msg & "データファイルが開けません！"
                MsgBox(msg, MsgBoxStyle.OkOnly, "オープンエラー")
                Exit Sub
            End Try
        Next i

        ' Any exception from the loader becomes ikey -1, a message, and KfileOK 0.
        Dim ikey As Integer = 0
        Try
            '計算条件データの入力
            DfileInputU(Fm)
        Catch ex As Exception
            ikey = -1
        End Try
        If ikey < 0 Then
            KfileOK = 0
            msg = "入力データファイルを読み込めません！"
            MsgBox(msg, MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If

        ' Title is saved before the structure file is loaded and restored afterwards, so the title
        ' from the input data file is kept.
        line = Title
        ikey = 0
        Try
            '構造軸剛性データの入力
            Dfile2InputU(Fstruct)
        Catch ex As Exception
            ikey = -1
        End Try
        If ikey < 0 Then
            KfileOK = 0
            msg = "構造データファイルを読み込めません！"
            MsgBox(msg, MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        Else
            Title = line
        End If

        '結果ファイル読み込み
        Call CfileInputU(Fy, ikey, -1)
        If ikey = 0 Then
            KfileOK = 0
            msg = "計算結果ファイルにデータがありません！"
            MsgBox(msg, MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If
        ReDim Tdisp(Npoint, 3) '時系列変位(節点,方向)
        Call Elem3DPrep()

        '
        '時系列変位データの準備
        '
        Nall = Ndim * Npoint
        ReDim Tu(Nall)
        ' These arrays and NvarPDSet are prepared only for Ntype 3, the case in which ResFileMakeU
        ' reads NvarPD.
        If Ntype = 3 Then
            ReDim Kdispmb(Nall)
            ReDim Nodemb(Nall)
            ReDim LrD(Nall)
            ReDim NvarPD(Npoint)
            Call NvarPDSet()
        End If

        Call TmpFileOut()

        ' KindPost 6 and 7 run this form's own routines, 3, 4 and 5 open their forms, and any
        ' other value opens Bars3VRPos5. Case 5 with KAnal above 0 returns without closing this
        ' form.
        Select Case KindPost
            Case 3
                Dim winForm = New Bars3VRPos7
                winForm.Show()
            Case 4
                Dim winForm = New Bars3VRPos9
                winForm.Show()
            Case 5
                If KAnal > 0 Then
                    line = "周波数応答のフーリエ変換には対応していません！"
                    MsgBox(line, MsgBoxStyle.OkOnly, "ファイルエラー")
                    Exit Sub
                End If
                Dim winForm = New Bars3VRPosF
                winForm.Show()
            Case 6
                Call ResDataTreat()
            Case 7
                Call ResDataKeyDisp()
            Case Else
                Dim winForm = New Bars3VRPos5
                winForm.Show()
        End Select
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' An accepted input file also proposes a result path: the text FileName puts in fcc, with .rep
    ''' appended.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim fstr As String
        Dim fcc As String = ""

        KfileOK = 0
        fstr = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.Filter = fstr
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fm = OpenFileDialog1.FileName
            TextBox1.Text = Fm
            If Fm <> "" Then
                FileName(Fm, fcc)
                Fy = fcc & ".rep"
                TextBox2.Text = Fy
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fy and TextBox2 change only when the dialog is accepted; the dialog starts from the current
    ''' result path when there is one.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        KfileOK = 0
        Dim fstr As String
        fstr = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        OpenFileDialog1.Filter = fstr
        OpenFileDialog1.FilterIndex = 2
        If TextBox2.Text <> "" Then
            OpenFileDialog1.FileName = TextBox2.Text
        End If
        OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fy = OpenFileDialog1.FileName
            TextBox2.Text = Fy
        End If
    End Sub

    ''' <summary>
    ''' If Fm is empty, TmpFileIn is called before the boxes are filled. A result path is derived
    ''' only when Fm is set and Fy is still empty.
    ''' </summary>
    Private Sub Bars3VRPost_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fcc As String = ""
        Select Case KindPost
            Case 1
                Label1.Text = "変位図の作成"
            Case 2
                Label1.Text = "応力図の作成"
            Case 3
                Label1.Text = "グラフデータの作成"
            Case 4
                Label1.Text = "アニメーションの設定"
            Case 5
                Label1.Text = "一般応答変位の周波数分析の設定"
            Case 6
                Label1.Text = "解析結果の端数処理"
            Case 7
                Label1.Text = "解析結果の主要値表示"
        End Select
        If Fm = "" Then
            Call TmpFileIn()
        End If
        TextBox1.Text = Fm
        If Fm <> "" And Fy = "" Then
            Call FileName(Fm, fcc)
            Fy = fcc & ".rep"
        End If
        TextBox2.Text = Fy

    End Sub

    ''' <summary>
    ''' The FileOk event fires only when the user accepts, so a cancelled dialog leaves KfileOK at
    ''' 0.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1

    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1

    End Sub
End Class
