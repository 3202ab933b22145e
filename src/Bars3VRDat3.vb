''' <summary>
''' Shows one editable row per material, with its number and its density taken from RouMat(1..Nmat),
''' and writes grid edits back into RouMat before the next calculation step opens. Clipboard paste,
''' from Ctrl+V or Button4, first syncs the grid into RouMat, then snapshots the density column into
''' DataBuf, then overwrites densities from the pasted text. CancelTreat restores that snapshot, so
''' undo reaches back only to the latest paste. Inum and Jnum keep the cell position that each
''' redisplay scrolls back to.
''' </summary>
Public Class Bars3VRDat3
    Dim DataBuf(,) As String
    Dim Inum, Jnum As Integer
    Dim Dtx As New DataTable

    Private Sub CancelTreat()
        Dim n As Integer

        ' DataBuf stays Nothing until the first paste, so undo does nothing before then.
        If DataBuf Is Nothing Then Exit Sub

        'データーをReverse
        For n = 1 To Nmat
            RouMat(n) = Val(DataBuf(1, n - 1))
        Next n

        Call RouDatDisp()

        DataGrid1.CurrentCell = DataGrid1(Jnum, Inum)
    End Sub

    Private Sub PasteTreat()
        Dim Ln0, Ln1, Ln2, Ln3, Ln4, Lc0, Lc1, Lc2, Lmax As Integer
        Dim Ibuf() As String
        Dim delimA() As Char = {ControlChars.Cr}
        Dim delimB() As Char = {ControlChars.Tab, ","c}

        Dim text As String
        Dim dataArray As String()

        If Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) = False Then
            MsgBox("クリップボードのデータ形式が違います！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If

        ' Line feeds are dropped and rows split on CR, so CRLF text gives one entry per row; a
        ' trailing empty entry from the final newline is not counted.
        text = Clipboard.GetText().Replace(vbLf, "")
        dataArray = text.Split(delimA)
        Lmax = dataArray.Length
        If dataArray(Lmax - 1) = "" Then
            Lmax = Lmax - 1
        End If

        Lc0 = DataGrid1.CurrentCell.ColumnIndex
        Ln0 = DataGrid1.CurrentCell.RowIndex

        Inum = Ln0
        Jnum = Lc0

        ' Grid edits must reach RouMat first, or the redisplay after pasting would discard them.
        Call RouDatStore()

        Ln1 = Nmat - 1
        Lc1 = 1
        ' Only column 1 (density) is saved; rows 0..Nmat-1 match RouMat(1..Nmat).
        ReDim DataBuf(Lc1, Ln1)
        For Ln2 = 0 To Ln1
            For Lc2 = 1 To Lc1
                DataBuf(Lc2, Ln2) = DataGrid1.Item(Lc2, Ln2).Value
            Next Lc2
        Next Ln2

        For Ln2 = 0 To Lmax - 1
            Ln3 = Ln0 + Ln2                 'データ挿入開始行
            If Ln3 > Ln1 Then Exit For       '範囲をオーバーしたら挿入停止 
            Ln4 = Ln3 + 1                 '配列番号に合わせる

            Ibuf = dataArray(Ln2).Split(delimB)
            For Lc2 = 0 To Ibuf.Length - 1
                ' Only the field that lands in the density column is applied; from column 0, the
                ' line "3,7.8" sets RouMat(row+1)=7.8, and from column 1 the first field is used.
                If Lc0 + Lc2 = 1 Then
                    RouMat(Ln4) = Val(Ibuf(Lc2))
                End If
            Next Lc2

        Next Ln2

        Call RouDatDisp()

        DataGrid1.CurrentCell = DataGrid1(Jnum, Inum)

    End Sub

    Private Sub RouDatDisp()        'ﾃﾞー ﾀｸﾘｱ表示
        Dim Dt1 As New DataTable
        Dim Dr As DataRow
        Dim Ln As Integer

        ' A fresh table is bound each time, and Dtx is replaced so RouDatStore reads what is
        ' shown; Str gives positive numbers a leading space.
        Dt1.MinimumCapacity = Nmat
        Dt1.Columns.Add("材料番号", GetType(String))
        Dt1.Columns.Add("密度", GetType(String))

        For Ln = 1 To Nmat
            Dr = Dt1.NewRow()
            Dr.Item(0) = Str(Ln)
            Dr.Item(1) = Str(RouMat(Ln))
            Dt1.Rows.Add(Dr)
        Next Ln

        Dtx = Dt1
        DataGrid1.DataSource = Dtx

        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    Private Sub RouDatStore()       'ﾃﾞｰﾀｸﾘｱ保存
        Dim Ln As Integer

        For Ln = 1 To Nmat
            ' Val turns non-numeric cell text into 0.
            RouMat(Ln) = Val(Dtx.Rows(Ln - 1).Item(1))
        Next Ln

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, _
               ByVal e As System.EventArgs) Handles Button1.Click
        If CheckBox1.Checked = True Then
            ' Kboundfree is set from the checkbox before the calculation form opens.
            Kboundfree = 1
        Else
            Kboundfree = 0
        End If
        Call RouDatStore()      '材料定数設定

        If MsgBox("ﾏﾄﾘｯｸｽﾃﾞｰﾀ計算を開始しますか？", MsgBoxStyle.YesNo, _
                  "計算開始") = MsgBoxResult.Yes Then

            Dim Instance As New Bars3VibRes.Bars3VRCal3a
            Instance.Show()

            Call Me.Close()            ' 材料定数設定解除
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) Handles Button2.Click
        '戻る処理
        Call Me.Close()

    End Sub


    Private Sub Bars3VRDat3_Load(ByVal sender As System.Object, _
                     ByVal e As System.EventArgs) Handles MyBase.Load
        ' データ入力メニュー

        If Fstruct = "" Then       '構造データが読み込まれているか
            MsgBox("構造デ－タファイルが読み込まれていません。", vbOKOnly, "操作エラー")
            Me.Close()       ' MAT constant 解除
            Exit Sub
        End If

        Kboundfree = 0
        CheckBox1.Checked = False

        Call RouDatDisp()


    End Sub

    Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
        If (e.Modifiers And Keys.Control) = Keys.Control Then
            If e.KeyCode = Keys.V Then
                Call PasteTreat()
            End If
        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The current grid selection is copied in the grid's own clipboard format.
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())    '選択範囲をクリップボードへコピー
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Call PasteTreat()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Call CancelTreat()
    End Sub

End Class
