''' <summary>
''' グラフデータの作成（後処理）の前半。対象変数、節点の数とグラフデータファイル名を決め、
''' 節点番号を入力する Bars3VRPos8 へ渡す。Bars3VRPos8 の「戻る」で新しく開かれる。
''' </summary>
Public Class Bars3VRPos7

    Private Sub Bars3VRPos7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim B As String = ""
        ' Any KvalueG other than 2 or 3, including 0, selects RadioButton1, and Button1 then
        ' stores 1.
        RadioButton1.Checked = (KvalueG <> 2 And KvalueG <> 3)
        RadioButton2.Checked = (KvalueG = 2)
        RadioButton3.Checked = (KvalueG = 3)
        TextBox1.Text = LTrim(Str(NPgraph))
        ' Fgraph の既定名は入力データファイル名から作る（周波数分析の -FT.txt とは別にする）。
        FileName(Fm, B)
        ' A name left over from frequency analysis is replaced as well. For example, with Fm
        ' "frameVR.dat" the default becomes "frameVR-GR.txt".
        If Fgraph = "" Or Fgraph = B & "-FT.txt" Then Fgraph = B & "-GR.txt"
        TextBox2.Text = Fgraph
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim np As Integer = CInt(Val(TextBox1.Text))
        ' Non-numeric text gives 0 through Val and is refused. The limit of 20 applies even when
        ' Npoint is larger.
        If np < 1 Or np > 20 Or np > Npoint Then
            MsgBox("節点の数は1～20、かつ全節点数以下としてください。", MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End If
        NPgraph = np
        If RadioButton2.Checked Then
            KvalueG = 2
        ElseIf RadioButton3.Checked Then
            KvalueG = 3
        Else
            KvalueG = 1
        End If
        ' The name is taken as typed, without any check that the file can be written.
        Fgraph = TextBox2.Text
        Dim Form8 As New Bars3VRPos8()
        Form8.Show()
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' KfileOK is cleared first so that a cancelled dialog leaves TextBox2 unchanged.
        ' SaveFileDialog1_FileOk sets it back to 1.
        KfileOK = 0
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|グラフ用ファイル(*.txt)|*.txt"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = TextBox2.Text
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        If KfileOK > 0 Then TextBox2.Text = SaveFileDialog1.FileName
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

End Class
