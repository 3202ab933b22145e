''' <summary>
''' 解析データの入力・修正（データ＞データ入力・修正）。解析データ自身の設定を表示・変更し、
''' Bars3VRDat2（表形式の入力）が読み書きする配列の大きさをそろえてから Bars3VRDat2 へ渡す。
''' 値は Bars3VRCom に置き、このフォームは状態を持たない（Bars3VRDat2 の「戻る」で新しく開かれる）。
''' </summary>
Public Class Bars3VRDat1

    Private Sub Bars3VRDat1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form closes at once when no matrix has been read, because the array sizes set in
        ' Button1_Click depend on Norder.
        If Norder <= 0 Or RMmatrix Is Nothing Then
            MsgBox("マトリックスデータが読み込まれていません。", vbOKOnly, "操作エラー")
            Me.Close()
            Exit Sub
        End If
        Label2.Text = "データファイル：" & Fm
        Label3.Text = "［Bars3D構造ﾌｧｲﾙ］" & Fstruct
        Label4.Text = "問題のタイプ " & Str(Ntype) & "   節点数 " & Str(Npoint) & "   材料データ数 " & Str(Nmat) & _
            "   行列の次数 " & Str(Norder) & vbCrLf & "境界拘束の解除（0:なし、1:有り） " & Str(Kboundfree)
        TextBox1.Text = Title
        ' Each radio pair mirrors a 0/1 flag; any other value leaves both buttons of that pair
        ' unchecked.
        RadioButton1.Checked = (KindVEqua = 0)
        RadioButton2.Checked = (KindVEqua = 1)
        RadioButton3.Checked = (KindDamp = 0)
        RadioButton4.Checked = (KindDamp = 1)
        TextBox2.Text = LTrim(Str(CoeffM))
        TextBox3.Text = LTrim(Str(CoeffK))
        TextBox4.Text = LTrim(Str(Ndamp))
        RadioButton5.Checked = (KAnal = 0)
        RadioButton6.Checked = (KAnal = 1)
        TextBox5.Text = LTrim(Str(NvibTime))
        TextBox6.Text = LTrim(Str(FreqLVib))
        TextBox7.Text = LTrim(Str(NPvib))
        RadioButton7.Checked = (KindLvib = 0)
        RadioButton8.Checked = (KindLvib = 1)
        EnableSet()
    End Sub

    ''' <summary>選ばれた区分で使う入力欄だけを有効にする。</summary>
    Private Sub EnableSet() Handles RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, RadioButton5.CheckedChanged
        ' Only one button of each pair is handled, because both buttons of a pair raise
        ' CheckedChanged when the choice flips. The coefficient boxes are live only when
        ' RadioButton2 and RadioButton3 are both checked, that is, KindVEqua = 1 and KindDamp = 0.
        GroupBox2.Enabled = RadioButton2.Checked
        TextBox2.Enabled = RadioButton2.Checked And RadioButton3.Checked
        TextBox3.Enabled = TextBox2.Enabled
        TextBox4.Enabled = RadioButton2.Checked
        TextBox5.Enabled = RadioButton5.Checked
        TextBox6.Enabled = Not RadioButton5.Checked
    End Sub

    ''' <summary>2次元配列を新しい大きさにし、収まる値を残す。</summary>
    Private Function Resize2(Of T)(ByVal a(,) As T, ByVal n1 As Integer, ByVal n2 As Integer) As T(,)
        ' Upper bounds are n1 and n2, so index 0 is included. For example, a(3,4) resized to (2,6)
        ' keeps rows 0–2 and columns 0–4, and columns 5–6 start at the default. ReDim Preserve
        ' could change only the last dimension. When a is Nothing, a fresh array is returned.
        Dim b(n1, n2) As T
        If a IsNot Nothing Then
            For i As Integer = 0 To Math.Min(n1, a.GetUpperBound(0))
                For j As Integer = 0 To Math.Min(n2, a.GetUpperBound(1))
                    b(i, j) = a(i, j)
                Next j
            Next i
        End If
        Return b
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim kequa, kdamp, ndampx, kanalx, ntimex, npvibx, klvib As Integer
        Dim cm, ck, freq As Single
        kequa = IIf(RadioButton2.Checked, 1, 0)
        kdamp = IIf(RadioButton4.Checked, 1, 0)
        kanalx = IIf(RadioButton6.Checked, 1, 0)
        klvib = IIf(RadioButton8.Checked, 1, 0)
        cm = Val(TextBox2.Text)
        ck = Val(TextBox3.Text)
        ndampx = CInt(Val(TextBox4.Text))
        ntimex = CInt(Val(TextBox5.Text))
        freq = Val(TextBox6.Text)
        npvibx = CInt(Val(TextBox7.Text))
        ' Each check looks only at the fields that the chosen analysis kind uses.
        If kequa = 1 And ndampx < 0 Then
            MsgBox("ダンパー数は0以上としてください。", MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End If
        If kanalx = 0 And ntimex < 1 Then
            MsgBox("振動外力の時間メッシュ数は1以上としてください。", MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End If
        If kanalx = 1 And freq <= 0 Then
            MsgBox("振動外力の周波数は0より大きくしてください。", MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End If
        If npvibx < 1 Then
            MsgBox("振動外力の節点数は1以上としてください。", MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End If
        ' With KindVEqua = 0 the damping settings are not used. The stored KindDamp is kept, and
        ' the damper count is forced to 0.
        If kequa = 0 Then
            kdamp = KindDamp
            ndampx = 0
        End If
        ' The coefficients are taken from the boxes only in the one case where those boxes are
        ' enabled. Otherwise the stored values stay.
        If kdamp = 1 Or kequa = 0 Then
            cm = CoeffM
            ck = CoeffK
        End If
        ' The field for the other analysis kind keeps its stored value, so switching kinds back
        ' and forth does not lose it.
        If kanalx = 1 Then ntimex = NvibTime Else freq = FreqLVib
        ' Any difference from the stored values sets KdataChange to 1; this form never clears it.
        If TextBox1.Text <> Title Or kequa <> KindVEqua Or kdamp <> KindDamp Or cm <> CoeffM Or ck <> CoeffK _
            Or ndampx <> Ndamp Or kanalx <> KAnal Or ntimex <> NvibTime Or freq <> FreqLVib _
            Or npvibx <> NPvib Or klvib <> KindLvib Then KdataChange = 1
        Title = TextBox1.Text
        KindVEqua = kequa
        KindDamp = kdamp
        CoeffM = cm
        CoeffK = ck
        Ndamp = ndampx
        KAnal = kanalx
        NvibTime = ntimex
        FreqLVib = freq
        NPvib = npvibx
        KindLvib = klvib

        If KindVEqua = 1 And KindDamp = 1 Then ReDim Preserve Cmatrix(Norder)
        ' The tables are sized to the new counts before Bars3VRDat2 opens, because it reads and
        ' writes these arrays from index 1 up to those counts.
        KPdamp = Resize2(KPdamp, Ndamp, 2)
        DataDamp = Resize2(DataDamp, Ndamp, 4)
        ReDim Preserve KPvib(NPvib)
        JLoadVib = Resize2(JLoadVib, NPvib, 6)
        ' NLvib counts the positive entries of JLoadVib over nodes 1..NPvib and directions
        ' 1..Ndim. For example, with NPvib = 2, JLoadVib(1,1) = 1 and JLoadVib(2,3) = 2, NLvib is
        ' 2.
        NLvib = 0
        For i As Integer = 1 To NPvib
            For j As Integer = 1 To Ndim
                If JLoadVib(i, j) > 0 Then NLvib = NLvib + 1
            Next j
        Next i
        ' Time-history loads need one column per load for each time mesh. Frequency loads need one
        ' row per load.
        If KAnal = 0 Then
            FLvibTime = Resize2(FLvibTime, NvibTime, NLvib)
        Else
            DataFreq = Resize2(DataFreq, NLvib, 2)
        End If

        ' Bars3VRDat2 is shown before this form closes.
        Dim form As Bars3VRDat2 = New Bars3VRDat2()
        form.Show()
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
