Partial Public Class Bars3VRMenu
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    'Form は、コンポーネント一覧に後処理を実行するために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ' メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    ' Windows フォーム デザイナを使用して変更できます。  
    ' コード エディタを使って変更しないでください。
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents menuData As System.Windows.Forms.MenuItem
    Friend WithEvents menuCalc As System.Windows.Forms.MenuItem
    Friend WithEvents menuPost As System.Windows.Forms.MenuItem
    Friend WithEvents MenuEnd As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile0 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCal As System.Windows.Forms.MenuItem
    Friend WithEvents menuBars2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFileA0 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFileA1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFileA2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDisp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFileA3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuGraph As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAnimate As System.Windows.Forms.MenuItem
    Friend WithEvents MenuStDraw As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA1 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA2 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA3 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA4 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA5 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA6 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB1 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB2 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB3 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB4 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB5 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB6 As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFourier As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPostM As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCalB As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPostKD As System.Windows.Forms.MenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.menuBars2 = New System.Windows.Forms.MenuItem
        Me.MenuFileA0 = New System.Windows.Forms.MenuItem
        Me.MenuFileA1 = New System.Windows.Forms.MenuItem
        Me.MenuFileA2 = New System.Windows.Forms.MenuItem
        Me.MenuFileA3 = New System.Windows.Forms.MenuItem
        Me.UseFileA = New System.Windows.Forms.MenuItem
        Me.UseFileA1 = New System.Windows.Forms.MenuItem
        Me.UseFileA2 = New System.Windows.Forms.MenuItem
        Me.UseFileA3 = New System.Windows.Forms.MenuItem
        Me.UseFileA4 = New System.Windows.Forms.MenuItem
        Me.UseFileA5 = New System.Windows.Forms.MenuItem
        Me.UseFileA6 = New System.Windows.Forms.MenuItem
        Me.menuData = New System.Windows.Forms.MenuItem
        Me.MenuFile0 = New System.Windows.Forms.MenuItem
        Me.MenuFile1 = New System.Windows.Forms.MenuItem
        Me.MenuFile2 = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.UseFileB = New System.Windows.Forms.MenuItem
        Me.UseFileB1 = New System.Windows.Forms.MenuItem
        Me.UseFileB2 = New System.Windows.Forms.MenuItem
        Me.UseFileB3 = New System.Windows.Forms.MenuItem
        Me.UseFileB4 = New System.Windows.Forms.MenuItem
        Me.UseFileB5 = New System.Windows.Forms.MenuItem
        Me.UseFileB6 = New System.Windows.Forms.MenuItem
        Me.menuCalc = New System.Windows.Forms.MenuItem
        Me.MenuCal = New System.Windows.Forms.MenuItem
        Me.MenuCalB = New System.Windows.Forms.MenuItem
        Me.menuPost = New System.Windows.Forms.MenuItem
        Me.MenuDisp = New System.Windows.Forms.MenuItem
        Me.MenuStDraw = New System.Windows.Forms.MenuItem
        Me.MenuGraph = New System.Windows.Forms.MenuItem
        Me.MenuAnimate = New System.Windows.Forms.MenuItem
        Me.MenuFourier = New System.Windows.Forms.MenuItem
        Me.MenuPostM = New System.Windows.Forms.MenuItem
        Me.MenuPostKD = New System.Windows.Forms.MenuItem
        Me.MenuEnd = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuBars2, Me.menuData, Me.menuCalc, Me.menuPost, Me.MenuEnd})
        '
        'menuBars2
        '
        Me.menuBars2.Index = 0
        Me.menuBars2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFileA0, Me.MenuFileA1, Me.MenuFileA2, Me.MenuFileA3, Me.UseFileA})
        Me.menuBars2.Text = "Bars3Dデータ     "
        '
        'MenuFileA0
        '
        Me.MenuFileA0.Index = 0
        Me.MenuFileA0.Text = "構造ファイル読み込み"
        '
        'MenuFileA1
        '
        Me.MenuFileA1.Index = 1
        Me.MenuFileA1.Text = "マトリックスデータ計算"
        '
        'MenuFileA2
        '
        Me.MenuFileA2.Index = 2
        Me.MenuFileA2.Text = "解析計算用ファイルへ保存"
        '
        'MenuFileA3
        '
        Me.MenuFileA3.Index = 3
        Me.MenuFileA3.Text = "構造の作画"
        '
        'UseFileA
        '
        Me.UseFileA.Index = 4
        Me.UseFileA.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.UseFileA1, Me.UseFileA2, Me.UseFileA3, Me.UseFileA4, Me.UseFileA5, Me.UseFileA6})
        Me.UseFileA.Text = "最近使用したファイル"
        '
        'UseFileA1
        '
        Me.UseFileA1.Index = 0
        Me.UseFileA1.Text = "UseFileA1"
        '
        'UseFileA2
        '
        Me.UseFileA2.Index = 1
        Me.UseFileA2.Text = "UseFileA2"
        '
        'UseFileA3
        '
        Me.UseFileA3.Index = 2
        Me.UseFileA3.Text = "UseFileA3"
        '
        'UseFileA4
        '
        Me.UseFileA4.Index = 3
        Me.UseFileA4.Text = "UseFileA4"
        '
        'UseFileA5
        '
        Me.UseFileA5.Index = 4
        Me.UseFileA5.Text = "UseFileA5"
        '
        'UseFileA6
        '
        Me.UseFileA6.Index = 5
        Me.UseFileA6.Text = "UseFileA6"
        '
        'menuData
        '
        Me.menuData.Index = 1
        Me.menuData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile0, Me.MenuFile1, Me.MenuFile2, Me.MenuItem1, Me.UseFileB})
        Me.menuData.Text = "データ        "
        '
        'MenuFile0
        '
        Me.MenuFile0.Index = 0
        Me.MenuFile0.Text = "ファイル読み込み"
        '
        'MenuFile1
        '
        Me.MenuFile1.Index = 1
        Me.MenuFile1.Text = "データ入力・修正"
        '
        'MenuFile2
        '
        Me.MenuFile2.Index = 2
        Me.MenuFile2.Text = "ファイルへ保存"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 3
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem3})
        Me.MenuItem1.Text = "オプション"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "バックアップファイル作成"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "材料別色分け"
        '
        'UseFileB
        '
        Me.UseFileB.Index = 4
        Me.UseFileB.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.UseFileB1, Me.UseFileB2, Me.UseFileB3, Me.UseFileB4, Me.UseFileB5, Me.UseFileB6})
        Me.UseFileB.Text = "最近使用したファイル"
        '
        'UseFileB1
        '
        Me.UseFileB1.Index = 0
        Me.UseFileB1.Text = "UseFileB1"
        '
        'UseFileB2
        '
        Me.UseFileB2.Index = 1
        Me.UseFileB2.Text = "UseFileB2"
        '
        'UseFileB3
        '
        Me.UseFileB3.Index = 2
        Me.UseFileB3.Text = "UseFileB3"
        '
        'UseFileB4
        '
        Me.UseFileB4.Index = 3
        Me.UseFileB4.Text = "UseFileB4"
        '
        'UseFileB5
        '
        Me.UseFileB5.Index = 4
        Me.UseFileB5.Text = "UseFileB5"
        '
        'UseFileB6
        '
        Me.UseFileB6.Index = 5
        Me.UseFileB6.Text = "UseFileB6"
        '
        'menuCalc
        '
        Me.menuCalc.Index = 2
        Me.menuCalc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuCal, Me.MenuCalB})
        Me.menuCalc.Text = "計算          "
        '
        'MenuCal
        '
        Me.MenuCal.Index = 0
        Me.MenuCal.Text = "振動応答計算の実行"
        '
        'MenuCalB
        '
        Me.MenuCalB.Index = 1
        Me.MenuCalB.Text = "振動応答計算（バッチ処理）"
        '
        'menuPost
        '
        Me.menuPost.Index = 3
        Me.menuPost.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDisp, Me.MenuStDraw, Me.MenuGraph, Me.MenuAnimate, Me.MenuFourier, Me.MenuPostM, Me.MenuPostKD})
        Me.menuPost.Text = "後処理        "
        '
        'MenuDisp
        '
        Me.MenuDisp.Index = 0
        Me.MenuDisp.Text = "変位図の作画"
        '
        'MenuStDraw
        '
        Me.MenuStDraw.Index = 1
        Me.MenuStDraw.Text = "応力図の作画"
        '
        'MenuGraph
        '
        Me.MenuGraph.Index = 2
        Me.MenuGraph.Text = "グラフデータの作成"
        '
        'MenuAnimate
        '
        Me.MenuAnimate.Index = 3
        Me.MenuAnimate.Text = "アニメーション"
        '
        'MenuFourier
        '
        Me.MenuFourier.Index = 4
        Me.MenuFourier.Text = "一般応答変位の周波数分析"
        '
        'MenuPostM
        '
        Me.MenuPostM.Index = 5
        Me.MenuPostM.Text = "解析結果の端数処理"
        '
        'MenuPostKD
        '
        Me.MenuPostKD.Index = 6
        Me.MenuPostKD.Text = "解析結果の主要値表示"
        '
        'MenuEnd
        '
        Me.MenuEnd.Index = 4
        Me.MenuEnd.Text = "終了"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(72, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(322, 184)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(98, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(242, 32)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "部材３Ｄ振動応答解析"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(81, 240)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "説明書（PDFファイル）を参照"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(340, 240)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(187, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "フリーソフト（著作権開放）　　　braberio"
        '
        'Bars3VRMenu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(554, 265)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Menu = Me.MainMenu1
        Me.Name = "Bars3VRMenu"
        Me.Text = "Bars3VRMenu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region
End Class
