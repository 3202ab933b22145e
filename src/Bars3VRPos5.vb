' Lets the user pick one stored step of a vibration analysis result file and passes that step's
' data to a plotting form. Load and Activated fill the labels and a starting step from the shared
' analysis settings. Button1_Click checks the step and reads that step's displacements into Tdisp
' through CfileInput1U. For displacement plots (KindPost 1) it then opens Bars3VRPos6; otherwise
' it writes one chosen stress value per element end to a temp file through CfileInput2U and opens
' Bars3VRPos3. Both readers scan the result file Fy from its start, handing earlier step blocks to
' ResFileScanU, and Button3_Click reads the maximum-value section once and keeps it in Res.
Option Strict Off
Option Explicit On

Imports System.IO

Public Class Bars3VRPos5
    ''' <summary>
    ''' Text of the maximum-value section, built by ResMaxData1U or ResMaxData2U with Cr between
    ''' lines; it stays empty until Button3_Click first needs it and is then reused for the life of
    ''' the form.
    ''' </summary>
    Dim Res As String
    ''' <summary>
    ''' Last time mesh number, set in Load from TimeMax / DTime; it is the upper bound and the time
    ''' divisor when KAnal is 0.
    ''' </summary>
    Dim Kmax As Int32
    ''' <summary>
    ''' Leaves TimeNew (and AngleN when KAnal is not 0) at the values in the Kstep header, and
    ''' Tdisp(1..Npoint, 1..3) at that step's displacements; the reader stops only on a header whose
    ''' number equals Kstep, so Kstep has to be a step the file stores.
    ''' </summary>
    Private Sub CfileInput1U(ByVal fxx As String)
        '****************************************************************************
        '*   変位の振動解析結果ファイルに関する制御：Xfileの          読込み部作成    *
        '****************************************************************************
        ProgressBar1.Visible = True
        Dim i, m, nsec, istep2, ip, istep1 As Int32
        ' ファイル open
        Dim sr As New StreamReader(fxx)
        ip = 0
        ' 読む

        If KAnal = 0 Then
            ' nsec counts the stored steps up to and including the target and feeds only the
            ' progress bar. Kstep 40 with Nstep 10 gives 5, so four passed blocks plus the final
            ' read reach 100; the last step off the Nstep grid (Kstep 100, Nstep 30) gives 5 too.
            nsec = -Int(-Kstep / Nstep) + 1
            Do
                Dim datstr() As String
                datstr = sr.ReadLine.Split(","c)
                ' Only header lines are acted on; any other line read here is dropped, so the loop
                ' walks forward to the next step header.
                If datstr(0) = "＜時間メッシュ番号、時間＞" Then
                    istep1 = CInt(datstr(1))
                    TimeNew = CSng(datstr(2))
                    If istep1 = Kstep Then
                        Exit Do
                    End If
                    ' Step blocks before Kstep are handed to ResFileScanU with the reader, then
                    ' counted as passed for the progress bar.
                    ResFileScanU(sr)
                    ip += 1
                    ProgressBar1.Value = CInt(ip * 100 / nsec)
                    System.Windows.Forms.Application.DoEvents()
                End If
            Loop
        Else
            ' Every in-period mesh number from 0 to Kstep has its own block, so Kstep passed
            ' blocks plus the final read reach 100; Kstep 3 gives nsec 4, and the last update is 4
            ' * 100 / 4.
            nsec = Kstep + 1
            Do
                Dim datstr() As String
                datstr = sr.ReadLine.Split(","c)
                If datstr(0) = "＜周期内メッシュ番号、角度、周期内時間＞" Then
                    istep1 = CInt(datstr(1))
                    AngleN = CSng(datstr(2))
                    TimeNew = CSng(datstr(3))
                    If istep1 = Kstep Then
                        Exit Do
                    End If
                    ResFileScanU(sr)
                    ip += 1
                    ProgressBar1.Value = CInt(ip * 100 / nsec)
                    System.Windows.Forms.Application.DoEvents()
                End If
            Loop
        End If

        Do
            ' The displacement section follows the step header found above; the search stops at
            ' the end of the file if the marker is absent.
            If sr.ReadLine = "＜変位データ＞" Then
                Exit Do
            End If
        Loop Until sr.EndOfStream
        ' Skips the line just after the marker, before the per-node rows.
        sr.ReadLine()
        For i = 1 To Npoint
            Dim datstr() As String
            datstr = sr.ReadLine.Split(","c)
            For m = 1 To 3
                ' Columns 2 to 4 of each node row hold the three displacement components; rows are
                ' taken in file order as nodes 1 to Npoint.
                Tdisp(i, m) = CSng(datstr(m + 1))
            Next m
        Next i
        ip += 1
        ProgressBar1.Value = CInt(ip * 100 / nsec)
        System.Windows.Forms.Application.DoEvents()

        ' ファイル close
        sr.Close()
    End Sub
    ''' <summary>
    ''' Reads the same result file again up to the Kstep header and skips its displacement rows. It
    ''' then writes fyy: two title lines, then one line per element end with the element number,
    ''' node number and the value picked by Kvalue.
    ''' </summary>
    Private Sub CfileInput2U(ByVal fxx As String, ByVal fyy As String)
        '****************************************************************************
        '*   応力の振動解析結果ファイルに関する制御：Xfileの          読込み部作成    *
        '****************************************************************************
        Dim avtxt As String
        Dim nsec, istep2, ip, istep1 As Int32
        Dim ntnode(Npoint) As Int32
        Dim i, nelm, node, j, k As Int32
        Dim nd, locd As Int32
        Dim MaxV As Single
        Dim stress(13) As Single
        ProgressBar1.Visible = True
        ' Ntype 1 rows carry 5 stress columns and other types 13; stress is sized for the larger
        ' count, with index 0 unused.
        If Ntype = 1 Then
            nd = 5
        Else
            nd = 13
        End If
        ' ファイル open
        Dim sr As New StreamReader(fxx)
        Dim datstr() As String
        Dim sw As New StreamWriter(fyy)
        ' 読み込ませる

        ip = 0
        avtxt = "対象の応力ファイル"
        sw.WriteLine(avtxt)

        avtxt = "要素No.、節点No.、応力"
        sw.WriteLine(avtxt)

        If KAnal = 0 Then
            nsec = -Int(-Kstep / Nstep) + 1
            Do
                avtxt = sr.ReadLine
                datstr = avtxt.Split(","c)
                If datstr(0) = "＜時間メッシュ番号、時間＞" Then
                    istep1 = CInt(datstr(1))
                    TimeNew = CSng(datstr(2))
                    If istep1 = Kstep Then
                        Exit Do
                    End If
                    ResFileScanU(sr)
                    ip += 1
                    ProgressBar1.Value = CInt(ip * 100 / nsec)
                    System.Windows.Forms.Application.DoEvents()
                End If
            Loop
        Else
            nsec = Kstep + 1
            Do
                avtxt = sr.ReadLine
                datstr = avtxt.Split(","c)
                If datstr(0) = "＜周期内メッシュ番号、角度、周期内時間＞" Then
                    istep1 = CInt(datstr(1))
                    AngleN = CSng(datstr(2))
                    TimeNew = CSng(datstr(3))
                    If istep1 = Kstep Then
                        Exit Do
                    End If
                    ResFileScanU(sr)
                    ip += 1
                    ProgressBar1.Value = CInt(ip * 100 / nsec)
                    System.Windows.Forms.Application.DoEvents()
                End If
            Loop
        End If

        Do
            avtxt = sr.ReadLine
            If avtxt = "＜変位データ＞" Then
                Exit Do
            End If
        Loop Until sr.EndOfStream
        avtxt = sr.ReadLine
        ' The displacement section is one line after the marker plus Npoint rows, all skipped so
        ' the stress marker search starts past them.
        For i = 1 To Npoint
            avtxt = sr.ReadLine
        Next i
        Do
            avtxt = sr.ReadLine
            If avtxt = "＊＊ 応力・軸力等の出力 ＊＊" Then
                Exit Do
            End If
        Loop Until sr.EndOfStream
        avtxt = sr.ReadLine
        For nelm = 1 To Nelem
            ' Each element has two rows, one per end node, so fyy gets 2 * Nelem data lines.
            For k = 1 To 2
                avtxt = sr.ReadLine
                datstr = avtxt.Split(","c)
                i = CInt(datstr(1))
                node = CInt(datstr(2))
                For j = 1 To nd
                    ' Stresses start at column 3, so column j + 2 goes to stress(j).
                    stress(j) = CSng(datstr(j + 2))
                Next j
                ' Button1_Click sets Kvalue 3 to 6 or 8 only when Ntype > 1, so for Ntype 1 only
                ' stress(1) and stress(5), within the 5 columns read, are used. Kvalue 7 takes the
                ' absolute value of stress(5) or stress(12).
                Select Case Kvalue
                    Case 1, 2
                        MaxV = stress(1)
                    Case 3
                        MaxV = stress(8)
                    Case 4
                        MaxV = stress(9)
                    Case 5
                        MaxV = stress(10)
                    Case 6
                        MaxV = stress(11)
                    Case 7
                        If Ntype = 1 Then
                            MaxV = Math.Abs(stress(5))
                        Else
                            MaxV = Math.Abs(stress(12))
                        End If
                    Case 8
                        MaxV = stress(13)
                End Select

                ' Str puts a leading space before non-negative numbers, so element 12, node 3 and
                ' value 1.5 are written as " 12,   3,   1.5".
                avtxt = Str(i) + ",  " + Str(node) + ",  " + Str(MaxV)
                sw.WriteLine(avtxt)
            Next k
        Next nelm

        ip += 1
        ProgressBar1.Value = CInt(ip * 100 / nsec)
        System.Windows.Forms.Application.DoEvents()

        ' ファイル close
        sr.Close()
        sw.Close()

    End Sub

    ''' <summary>
    ''' Builds Res from the displacement maximum section of Fy: the two lines after its marker, then
    ''' the first line starting with 全δ and the ntn - 1 lines after it. Ntype 1 therefore yields 6
    ''' lines and other types 9.
    ''' </summary>
    Private Sub ResMaxData1U()
        Dim i, ntn As Int32
        Dim avtxt As String

        If Ntype = 1 Then
            ntn = 4
        Else
            ntn = 7
        End If
        ' ファイル open
        Dim sr As New StreamReader(Fy)
        Do
            avtxt = sr.ReadLine
            If avtxt = "＜振動外力と変位の最大値データ＞" Then
                Exit Do
            End If
        Loop Until sr.EndOfStream
        avtxt = sr.ReadLine
        Res = avtxt
        avtxt = sr.ReadLine
        Res += Cr + avtxt
        Do
            avtxt = sr.ReadLine
        Loop Until InStr(avtxt, "全δ") = 1 Or sr.EndOfStream
        Res += Cr + avtxt
        For i = 2 To ntn
            avtxt = sr.ReadLine
            Res += Cr + avtxt
        Next i

        ' ファイル close
        sr.Close()
    End Sub
    Private Sub ResMaxData2U()
        Dim i As Int32
        Dim avtxt As String

        ' ファイル open
        Dim sr As New StreamReader(Fy)
        Do
            avtxt = sr.ReadLine
            If avtxt = "＜応力・軸力等の最大・最小値データ＞" Then
                Exit Do
            End If
        Loop Until sr.EndOfStream
        avtxt = sr.ReadLine
        Res = avtxt
        avtxt = sr.ReadLine
        Res += Cr + avtxt

        If Ntype = 1 Then
            For i = 1 To 2
                avtxt = sr.ReadLine
                Res += Cr + avtxt
            Next i
            For i = 1 To 6
                avtxt = sr.ReadLine
            Next i
            avtxt = sr.ReadLine
            Res += Cr + avtxt
        Else
            For i = 1 To 2
                avtxt = sr.ReadLine
                Res += Cr + avtxt
            Next i
            For i = 1 To 12
                avtxt = sr.ReadLine
            Next i
            For i = 1 To 6
                avtxt = sr.ReadLine
                Res += Cr + avtxt
            Next i
        End If

        ' ファイル close
        sr.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim huns As Int32
        Dim ErrorS As Int32
        ' Val reads the leading number of the text and gives 0 when there is none, so an empty box
        ' asks for step 0.
        Kstep = Val(TextBox1.Text)
        ErrorS = 0
        If KAnal = 0 Then
            If Kstep < 0 Or Kstep > Kmax Then
                ErrorS = 1
            ElseIf Kstep <> Kmax And Nstep > 1 Then
                huns = Kstep Mod Nstep
                If huns <> 0 Then
                    ErrorS = 1
                End If
            End If
            If ErrorS = 1 Then
                MsgBox("時間メッシュ番号の入力が間違っています！", , "データエラー")
                Exit Sub
            End If
        Else
            If Kstep < 0 Or Kstep > NdivCyc Then
                ErrorS = 1
            End If
            If ErrorS = 1 Then
                MsgBox("周期内メッシュ番号の入力が間違っています！", , "データエラー")
                Exit Sub
            End If
        End If
        ' The displacement read runs for both kinds of plot, so TimeNew, AngleN and Tdisp match
        ' Kstep before either plotting form opens.
        CfileInput1U(Fy)
        If KindPost = 1 Then
            Dim A6 As New Bars3VRPos6
            A6.Show()
            Exit Sub
        End If

        ' Kvalue 0 marks no selection; buttons 3 to 6 and 8 are checked only when Ntype > 1, the
        ' same buttons that Load hides for Ntype 1.
        Kvalue = 0
        If RadioButton1.Checked Then
            Kvalue = 1
        ElseIf RadioButton2.Checked Then
            Kvalue = 2
        ElseIf RadioButton7.Checked Then
            Kvalue = 7
        ElseIf Ntype > 1 Then
            If RadioButton3.Checked Then
                Kvalue = 3
            ElseIf RadioButton4.Checked Then
                Kvalue = 4
            ElseIf RadioButton5.Checked Then
                Kvalue = 5
            ElseIf RadioButton6.Checked Then
                Kvalue = 6
            ElseIf RadioButton8.Checked Then
                Kvalue = 8
            End If
        End If

        If Kvalue > 0 Then
            ' Fy2 keeps the path of the stress list, in the DirOpen folder, in the shared state
            ' before Bars3VRPos3 is opened.
            Fy2 = DirOpen + "\Bars3VRPos3.tmp"
            Call CfileInput2U(Fy, Fy2)
            Dim A3 As New Bars3VRPos3
            A3.Show()
        Else
            MsgBox("変数を選択してください。", , "変数選択エラー")
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Res starts as Nothing, which VB compares equal to an empty string, so the section is
        ' read on the first click only; DoEvents lets Label8 paint before the read.
        If Res = "" Then
            Label8.Visible = True
            System.Windows.Forms.Application.DoEvents()
            If KindPost = 1 Then
                Call ResMaxData1U()
            Else
                Call ResMaxData2U()
            End If
            Label8.Visible = False
        End If
        MsgBox(Res, , "最大値データ")
    End Sub

    ''' <summary>
    ''' Runs each time the form gains focus, so the box and label return to the current Kstep. Time
    ''' is TimeMax * Kstep / Kmax: TimeMax 2, Kmax 200 and Kstep 50 give 0.5. The angle is 360 *
    ''' Kstep / NdivCyc: NdivCyc 36 and Kstep 9 give 90, and this path also stores it in AngleN.
    ''' </summary>
    Private Sub Bars3VRPos5_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim ang As Single
        Dim timep As Single
        Dim astr As String

        ProgressBar1.Visible = False
        If KAnal = 0 Then
            TextBox1.Text = LTrim(Str(Kstep))
            ang = CSng((TimeMax * Kstep) / Kmax)
            astr = "左記指定時の時間は" + Str(ang)
            Label6.Text = astr
        Else
            TextBox1.Text = LTrim(Str(Kstep))
            AngleN = CSng((360 * Kstep) / NdivCyc)
            astr = "左記指定の角度は" + Str(AngleN)
            Label6.Text = astr
        End If
    End Sub

    ''' <summary>
    ''' Runs before the first Activated, setting Kmax and the starting Kstep that Activated then
    ''' shows.
    ''' </summary>
    Private Sub Bars3VRPos5_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim avtxt As String
        Dim timep As Single

        Label8.Visible = False
        If KAnal = 0 Then
            ' The 0.001 keeps a quotient that rounding leaves just under a whole number, such as
            ' 99.9996, from dropping to 99.
            Kmax = CInt(Int(TimeMax / DTime + 0.001))
            avtxt = "時間メッシュ番号を指定してください。"
            Label4.Text = avtxt + "（計算打切り時間" + Str(TimeMax) + "）"
            Label5.Text = "時間メッシュ番号"
            avtxt = "(最大メッシュ番号" + Str(Kmax) + "    "
            Label7.Text = avtxt + Str(Nstep) + "飛び）"
            Kstep = Kmax
        Else
            avtxt = "周期内メッシュ番号を指定してください。"
            Label4.Text = avtxt + "（角度は0～360°）"
            Label5.Text = "周期内メッシュ番号"
            avtxt = "(最大メッシュ番号" + Str(NdivCyc) + "    "
            Label7.Text = avtxt + "1飛び）"
            ' Starts at a quarter period, 90 degrees; CInt rounds halves to even, so NdivCyc 10
            ' gives 2.
            Kstep = CInt(NdivCyc / 4)
        End If

        If KindPost = 1 Then
            Label1.Text = "変位図の指定"
            Label2.Visible = False
            Label3.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton3.Visible = False
            RadioButton4.Visible = False
            RadioButton5.Visible = False
            RadioButton6.Visible = False
            RadioButton7.Visible = False
            RadioButton8.Visible = False

        Else
            Label1.Text = "応力図の指定"
            If Ntype < 2 Then
                RadioButton3.Visible = False
                RadioButton4.Visible = False
                RadioButton5.Visible = False
                RadioButton6.Visible = False
                RadioButton8.Visible = False
            End If
            ' Kvalue keeps its value from earlier use, and a value this Ntype cannot show is reset
            ' to 1. And binds tighter than Or, so Ntype 1 keeps only 1, 2 and 7.
            If Kvalue < 1 Then
                Kvalue = 1
            ElseIf Ntype = 1 Then
                If Kvalue > 2 And Kvalue < 7 Or Kvalue > 7 Then
                    Kvalue = 1
                End If
            Else
                If Kvalue > 8 Then
                    Kvalue = 1
                End If
            End If
            Select Case Kvalue
                Case 1
                    RadioButton1.Checked = True
                Case 2
                    RadioButton2.Checked = True
                Case 3
                    RadioButton3.Checked = True
                Case 4
                    RadioButton4.Checked = True
                Case 5
                    RadioButton5.Checked = True
                Case 6
                    RadioButton6.Checked = True
                Case 7
                    RadioButton7.Checked = True
                Case 8
                    RadioButton8.Checked = True

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Acts only on Enter: it stores the typed step in Kstep and previews its time or angle,
    ''' checking only the upper bound. The negative and Nstep-grid checks are made in Button1_Click,
    ''' and Kstep is stored even when the bound check fails.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim timeSTR As String
        Dim timeP As Single
        Dim istr As String
        Dim ErrorS As Int32

        istr = ""
        If e.KeyChar <> Chr(13) Then Exit Sub
        ErrorS = 0
        Kstep = Val(TextBox1.Text)
        If KAnal = 0 Then
            If Kstep > Kmax Then
                istr = "指定の時間メッシュ番号がオーバーです！"
                ErrorS = 1
            Else
                timeP = CSng((TimeMax * Kstep) / Kmax)
                timeSTR = "左記指定時の時間は" + Str(timeP)
                Label6.Text = timeSTR
            End If
        Else
            If Kstep > NdivCyc Then
                istr = "指定の周期内メッシュ番号がオーバーです！"
                ErrorS = 1
            Else
                timeP = CSng((360 * Kstep) / NdivCyc)
                timeSTR = "左記指定の角度は" + Str(timeP)
                Label6.Text = timeSTR
            End If
        End If
        If ErrorS > 0 Then
            MsgBox(istr, , "入力エラー")
        End If
    End Sub
End Class
