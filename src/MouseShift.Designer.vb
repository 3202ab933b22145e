<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MouseShift
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。  
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(488, 264)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "マウス操作の説明" & vbCrLf & vbCrLf & _
            "・左ボタンでドラッグ：矩形領域の拡大" & vbCrLf & _
            "　「選択領域を拡大しますか？」で「はい」とすると、両端が領域内にある要素を描画" & vbCrLf & _
            "・Shift＋左ボタンでドラッグ（50ピクセル以上動かして離す）：回転" & vbCrLf & _
            "　上端・下端の帯からは鉛直軸回り、左端・右端の帯からは水平軸回り、" & vbCrLf & _
            "　それ以外は視線回りに回転" & vbCrLf & _
            "［以下は構造の作画、応力図、変位図のみ］" & vbCrLf & _
            "・中ボタンでドラッグ：図の移動" & vbCrLf & _
            "・ホイール：図の拡大・縮小" & vbCrLf & _
            "・右クリック：構造の作画では要素の各番号、変位図では最も近い節点の変位を表示" & vbCrLf & _
            "　（ESCキーで表示を解除）"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Wheat
        Me.Button1.Location = New System.Drawing.Point(216, 288)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "閉じる"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'MouseShift
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(520, 328)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "MouseShift"
        Me.Text = "マウス操作の説明"
        Me.ResumeLayout(False)

    End Sub
End Class
