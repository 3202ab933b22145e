''' <summary>
''' A form for choosing an input data file and a result (.rep) file, then validating the data and
''' starting a calculation. Button3 and Button4 show file dialogs. Their FileOk handlers set the
''' shared KfileOK flag, which each button resets before the dialog and reads afterwards. Button1
''' copies the text boxes into Fm and Fy and calls DataRead. DataRead reads the data file and then
''' the structure file named by Fstruct, runs the material, damper and acceleration checks, and
''' calls TmpFileOut and VCosCalc. Only after that does the Bars3VRCal2 form open and this one
''' close.
''' </summary>
Public Class Bars3VRCalc

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Errmsg As String = "", Ecap As String = ""

        ' The text boxes override Fm and Fy, so hand-typed paths are used; Fy is not checked here.
        Fm = TextBox1.Text
        Fy = TextBox2.Text
        If Not DataRead(Errmsg, Ecap) Then
            MsgBox(Errmsg, MsgBoxStyle.OkOnly, Ecap)
            Exit Sub
        End If

        Dim Bars3VRCal2 As New Bars3VRCal2
        Call Bars3VRCal2.Show()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads the data file Fm and its structure file, checks them and runs VCosCalc. On a failure
    ''' it returns False with the message and its caption; the batch form uses it for each file.
    ''' </summary>
    Friend Shared Function DataRead(ByRef Errmsg As String, ByRef Ecap As String) As Boolean
        Dim Ierr, Jrr, Mrr As Integer

        Try
            ' Opening and immediately closing a reader only tests that the file can be opened,
            ' before any parsing starts.
            Dim sr As New System.IO.StreamReader(Fm)
            sr.Close()
        Catch
            Errmsg = "入力データファイルが開けません！"
            Ecap = "オープンエラー"
            Return False
        End Try
        'ファイル入力 Dfile.dat
        Try
            DfileInputU(Fm)
        Catch Err As Exception
            ' Ierr starts at 0 as a local Integer, so any exception from the reader is the only
            ' way to reach this failure branch.
            Ierr = -1
        End Try
        If Ierr < 0 Then
            Errmsg = "入力データファイルを読み込めません！"
            Ecap = "ファイルエラー"
            Return False
        End If

        '構造データファイル読み込み[2]
        Errmsg = Title
        Ierr = 0
        Try
            Dfile2InputU(Fstruct)
        Catch Err As Exception
            Ierr = -1
        End Try
        If Ierr < 0 Then
            Errmsg = "構造データファイルを読み込めません！"
            Ecap = "ファイルエラー"
            Return False
        End If
        Title = Errmsg


        '物性値を入れないBAR番号を探す。
        MatErrorCheck(Mrr, Jrr, Ierr)
        If Ierr < 0 Then
            Errmsg = "材料番号" & LTrim(Str(Mrr)) & "の" & Str(Jrr) & "番目の物性値が入力されていません！"
            Ecap = "入力データエラー"
            Return False
        End If

        ' Damper checks run only when KindVEqua is 1 and at least one damper exists. Ierr 1 means
        ' a node is out of range and 2 means a coefficient of zero or less; other values pass.
        If KindVEqua = 1 And Ndamp > 0 Then
            Call DampErrorCheck(Ierr)
            If Ierr = 1 Then
                Errmsg = "ダンパーの節点番号が要素節点範囲外です！"
                Ecap = "データエラー"
                Return False
            End If
            If Ierr = 2 Then
                Errmsg = "減衰係数が0以下です!"
                Ecap = "データエラー"
                Return False
            End If
        End If

        If KindLvib = 1 Then
            Call AccDataCheck(Ierr)
            ' Only Ierr = 2 is treated as an error here.
            If Ierr = 2 Then
                Errmsg = "周波数加速度加振が全要素で有り!"
                Ecap = "データエラー"
                Return False
            End If
        End If

        Call TmpFileOut()

        Call VCosCalc(Ierr)
        Return True
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim fname, Car, Errmsg As String
        fname = ""

        ' KfileOK is cleared before the dialog, so a cancelled dialog leaves it 0 and nothing
        ' changes.
        KfileOK = 0
        Car = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.Filter = Car
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        Call OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fm = OpenFileDialog1.FileName
            TextBox1.Text = Fm
            If Fm <> "" Then
                FileName(Fm, fname)
                ' The suggested result name is the FileName output followed by ".rep".
                Fy = fname & ".rep"
                TextBox2.Text = Fy
            End If
            Try
                Dim sr As New System.IO.StreamReader(Fm)
                sr.Close()
            Catch
                KfileOK = 0
                Errmsg = "入力データファイルが開けません！"
                MsgBox(Errmsg, MsgBoxStyle.OkOnly, "オープンエラー")
                Exit Sub
            End Try
            'ファイル入力 Dfile.dat
            Dim Ierr As Integer
            Ierr = 0
            Try
                Call DfileInputU(Fm)
            Catch Err As Exception
                Ierr = -1
            End Try
            If Ierr < 0 Then
                KfileOK = 0
                Errmsg = "入力データファイルを読み込めません！"
                MsgBox(Errmsg, MsgBoxStyle.OkOnly, "ファイルエラー")
                Exit Sub
            End If
            ' DfileInputU has just run, so Fstruct now refers to the newly chosen data file.
            Label2.Text = "［Bars3Dファイル］" & Fstruct
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim Car, fname As String
        fname = ""
        ' The suggested save name is rebuilt from Fm, replacing any path typed into TextBox2.
        If (Fm <> "") Then
            Call FileName(Fm, fname)
            Fy = fname & ".rep"
        End If
        KfileOK = 0
        Car = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        SaveFileDialog1.Filter = Car & "rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fy
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        Call SaveFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fy = SaveFileDialog1.FileName
            TextBox2.Text = Fy
        End If
    End Sub

    Private Sub Bars3VRCalc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fname As String
        fname = ""
        ' The last paths are restored from the temporary file only when no data file is set yet.
        ' TmpFileOut in DataRead writes that file.
        If (Fm = "") Then Call TmpFileIn()
        TextBox1.Text = Fm
        If (Fm <> "") Then
            Call FileName(Fm, fname)
            Fy = fname & ".rep"
            TextBox2.Text = Fy
            Label2.Text = "［Bars3Dファイル］" & Fstruct
        Else
            TextBox2.Text = ""
        End If

    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' This sets the flag that the buttons read after ShowDialog returns.
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub


End Class
