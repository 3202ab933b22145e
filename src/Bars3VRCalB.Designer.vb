<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Bars3VRCalB
    Inherits Bars3VRCal2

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

    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。  
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label12 = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(16, 300)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(384, 16)
        Me.Label12.Text = "解析データファイル（１行に１ファイル）"
        Me.Label12.TabIndex = 0
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Button3.Location = New System.Drawing.Point(408, 296)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.Text = "ファイル選択"
        Me.Button3.UseVisualStyleBackColor = False
        Me.Button3.TabIndex = 1
        '
        'TextBox8
        '
        Me.TextBox8.Multiline = True
        Me.TextBox8.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox8.Location = New System.Drawing.Point(16, 324)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(488, 100)
        Me.TextBox8.TabIndex = 2
        Me.Label1.Text = "振動応答計算（バッチ処理）"
        Me.Button1.Location = New System.Drawing.Point(128, 436)
        Me.Button2.Location = New System.Drawing.Point(304, 436)
        Me.OpenFileDialog1.Multiselect = True
        '
        'Bars3VRCalB
        '
        Me.ClientSize = New System.Drawing.Size(520, 476)
        Me.Controls.Add(Me.TextBox8)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Label12)
        Me.Name = "Bars3VRCalB"
        Me.Text = "Bars3VRCalB"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
