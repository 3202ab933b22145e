''' <summary>
''' 振動応答計算の条件設定。Bars3VRCalc がデータを読み込んだ後に開き、Bars3VRCal3 が読む
''' 計算条件（静荷重の有無と解析種類ごとのパラメーター）を Bars3VRCom に置いて計算を始める。
''' バッチ処理の Bars3VRCalB も同じ条件欄と検査を使う。
''' </summary>
Public Class Bars3VRCal2

    ''' <summary>
    ''' Fills the fields from the shared values, so a reopened form shows the conditions last stored
    ''' by ParamSet.
    ''' </summary>
    Private Sub Bars3VRCal2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label2.Text = "［入力ﾃﾞｰﾀﾌｧｲﾙ］" & Fm
        Label3.Text = "［計算結果ﾌｧｲﾙ］" & Fy
        If KAnal = 0 Then
            Label4.Text = "解析種類：一般応答"
        Else
            Label4.Text = "解析種類：周波数応答"
        End If
        ' Only one of the two groups is editable, chosen by KAnal.
        GroupBox2.Enabled = (KAnal = 0)
        GroupBox3.Enabled = (KAnal = 1)
        RadioButton1.Checked = (KindSLoad = 0)
        RadioButton2.Checked = (KindSLoad = 1)
        ' Str gives non-negative numbers a leading space, which LTrim removes.
        TextBox1.Text = LTrim(Str(TimeMax))
        TextBox2.Text = LTrim(Str(DTime))
        TextBox3.Text = LTrim(Str(NstepF))
        TextBox4.Text = LTrim(Str(Nstep))
        TextBox5.Text = LTrim(Str(NKmax))
        TextBox6.Text = LTrim(Str(NdivCyc))
        TextBox7.Text = LTrim(Str(EpsCalc))
    End Sub

    ''' <summary>
    ''' 解析種類 k0～k1 の条件を検査し、計算を止める値はメッセージで断る。すべて通れば条件を
    ''' Bars3VRCom に置いて True を返す。
    ''' </summary>
    Friend Function ParamSet(ByVal k0 As Integer, ByVal k1 As Integer) As Boolean
        Dim tmax, dt, eps As Single
        Dim nsf, ns, nk, ndiv As Integer
        ' Val turns text that does not start with a number into 0, so a blank field fails the
        ' checks below. CInt rounds, so 0.4 becomes 0 and is refused.
        tmax = Val(TextBox1.Text)
        dt = Val(TextBox2.Text)
        nsf = CInt(Val(TextBox3.Text))
        ns = CInt(Val(TextBox4.Text))
        nk = CInt(Val(TextBox5.Text))
        ndiv = CInt(Val(TextBox6.Text))
        eps = Val(TextBox7.Text)
        ' k0 = 0 turns on the time-history checks and k1 = 1 the frequency checks. StartCalc
        ' passes KAnal for both, so only the set for the chosen analysis runs.
        If k0 = 0 Then
            If tmax <= 0 Or dt <= 0 Then
                MsgBox("計算打切り時間と計算時間間隔は0より大きくしてください。", MsgBoxStyle.OkOnly, "入力エラー")
                Return False
            End If
            If nsf < 1 Or ns < 1 Then
                MsgBox("振動外力時間間隔の倍率と出力時間間隔の倍率は1以上としてください。", MsgBoxStyle.OkOnly, "入力エラー")
                Return False
            End If
        End If
        If k1 = 1 Then
            If nk < 1 Or ndiv < 1 Then
                MsgBox("最大繰返し数と１周期分割数は1以上としてください。", MsgBoxStyle.OkOnly, "入力エラー")
                Return False
            End If
            If eps <= 0 Then
                MsgBox("収束判定誤差比率は0より大きくしてください。", MsgBoxStyle.OkOnly, "入力エラー")
                Return False
            End If
        End If
        ' Every check comes before any store, so a refused entry leaves all shared values
        ' unchanged.
        KindSLoad = IIf(RadioButton2.Checked, 1, 0)
        If k0 = 0 Then
            TimeMax = tmax
            DTime = dt
            NstepF = nsf
            Nstep = ns
        End If
        If k1 = 1 Then
            NKmax = nk
            NdivCyc = ndiv
            EpsCalc = eps
        End If
        Return True
    End Function

    ''' <summary>計算開始ボタンの処理。Bars3VRCalB はバッチ処理に置き換える。</summary>
    Protected Overridable Sub StartCalc()
        ' ParamSet has already shown the message, so the form simply stays open for correction.
        If Not ParamSet(KAnal, KAnal) Then Exit Sub
        ' Bars3VRCal3 は計算中に DoEvents を呼ぶので、その間ボタンを押せないようにする。
        Button1.Enabled = False
        Button2.Enabled = False
        ' Bars3VRCal3 reads the conditions ParamSet stored, so it is created only after that
        ' succeeds.
        Dim Cal3 As New Bars3VRCal3
        Cal3.Show()
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        StartCalc()
    End Sub

    ''' <summary>
    ''' Closing without ParamSet leaves the shared conditions as they were.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
