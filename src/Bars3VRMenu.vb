' Main menu form of a program that analyses how truss, rigid-frame or mixed structures respond to
' vibration loads. Main starts this form as the application window. Its Load handler fills the
' description label, applies the backup and colour options, and builds two recent-file submenus of
' six fixed slots each from the UFileA and UFileB lists. Most menu handlers assign shared
' variables such as InOut, KindPost, KindBatch, KindVEqua, Fm or Fstruct and then show a new form,
' always assigning before Show. Calculation, post-processing and exit items first pass through
' DataStoreCheck and stop when it returns No.
Partial Public Class Bars3VRMenu

#Region " 新規 "

    ''' <summary>
    ''' The base Form constructor runs first, then InitializeComponent creates the menu items and
    ''' label the handlers use, so none of them may be touched before it returns.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region
#Region " 定数宣言 "

#End Region
#Region " 変数宣言 "

#End Region
#Region " 静的変数宣言 "

#End Region
#Region " プロシージャ "

    ''' <summary>
    ''' Entry point: STAThread gives the UI thread the single-threaded apartment Windows Forms
    ''' needs, and Application.Run shows the default My.Forms instance and runs the message loop
    ''' until that form closes.
    ''' </summary>
    <STAThread()> Shared Sub Main()
        Application.Run(My.Forms.Bars3VRMenu)
    End Sub


    '//////////////////////////////////////////////////////////////////////
    Private Sub UFileAOpen(ByVal i As Integer)
        '============================================= 02/06/17
        Fstruct = UFileA(i)   '<I>保存時に参照する構造データ
        ' The recent-file paths and MenuFile0 set InOut to 0 before showing a data form, while the
        ' save paths set 1.
        InOut = 0
        ' A new instance is made on each call and Show is modeless, so this method returns at once
        ' and picking several entries opens several windows side by side.
        Dim MatrixData As New AnalVDat6a
        MatrixData.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub UFileAtreat()
        '============================================= 02/06/17
        '新規、必ず6項目について入れ替え、又は追加,入れ替えるときは
        '必ず、そのルーチンを再調整が必要
        If UFileA(1) <> "" Then
            ' All six slots are handled the same way: a non-empty name enables the item and
            ' prefixes its slot number, and an empty one disables it and blanks its text. For
            ' example UFileA(2) = "frame.dat" gives an enabled item reading "2: frame.dat", while
            ' UFileA(5) = "" leaves item 5 greyed out with no text. Index 0 of the list is not
            ' read here.
            UseFileA1.Enabled = True
            UseFileA1.Text = "1: " + UFileA(1)
        Else
            UseFileA1.Enabled = False
            UseFileA1.Text = ""
        End If
        If UFileA(2) <> "" Then
            UseFileA2.Enabled = True
            UseFileA2.Text = "2: " + UFileA(2)
        Else
            UseFileA2.Enabled = False
            UseFileA2.Text = ""
        End If
        If UFileA(3) <> "" Then
            UseFileA3.Enabled = True
            UseFileA3.Text = "3: " + UFileA(3)
        Else
            UseFileA3.Enabled = False
            UseFileA3.Text = ""
        End If
        If UFileA(4) <> "" Then
            UseFileA4.Enabled = True
            UseFileA4.Text = "4: " + UFileA(4)
        Else
            UseFileA4.Enabled = False
            UseFileA4.Text = ""
        End If
        If UFileA(5) <> "" Then
            UseFileA5.Enabled = True
            UseFileA5.Text = "5: " + UFileA(5)
        Else
            UseFileA5.Enabled = False
            UseFileA5.Text = ""
        End If
        If UFileA(6) <> "" Then
            UseFileA6.Enabled = True
            UseFileA6.Text = "6: " + UFileA(6)
        Else
            UseFileA6.Enabled = False
            UseFileA6.Text = ""
        End If
        ' Clearing the flag makes UseFileA_Popup skip the rebuild until KnewUFileA is set above
        ' zero again.
        KnewUFileA = 0
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub UFileBOpen(ByVal i As Integer)
        '============================================= 02/06/17
        Fm = UFileB(i)
        ' Same pattern as UFileAOpen, but the chosen name goes into Fm and the AnalDat6 form is
        ' opened, the same form MenuFile0 uses for reading.
        InOut = 0
        Dim InDat As New AnalDat6
        InDat.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub UFileBtreat()
        '============================================= 02/06/17
        '新規、必ず6項目について入れ替え、又は追加,入れ替えるときは
        '必ず、そのルーチンを再調整が必要
        If UFileB(1) <> "" Then
            ' Mirrors UFileAtreat for the UFileB list and the UseFileB items; both methods read
            ' only slots 1 to 6, so entries past the sixth never appear in the menu.
            UseFileB1.Enabled = True
            UseFileB1.Text = "1: " + UFileB(1)
        Else
            UseFileB1.Enabled = False
            UseFileB1.Text = ""
        End If
        If UFileB(2) <> "" Then
            UseFileB2.Enabled = True
            UseFileB2.Text = "2: " + UFileB(2)
        Else
            UseFileB2.Enabled = False
            UseFileB2.Text = ""
        End If
        If UFileB(3) <> "" Then
            UseFileB3.Enabled = True
            UseFileB3.Text = "3: " + UFileB(3)
        Else
            UseFileB3.Enabled = False
            UseFileB3.Text = ""
        End If
        If UFileB(4) <> "" Then
            UseFileB4.Enabled = True
            UseFileB4.Text = "4: " + UFileB(4)
        Else
            UseFileB4.Enabled = False
            UseFileB4.Text = ""
        End If
        If UFileB(5) <> "" Then
            UseFileB5.Enabled = True
            UseFileB5.Text = "5: " + UFileB(5)
        Else
            UseFileB5.Enabled = False
            UseFileB5.Text = ""
        End If
        If UFileB(6) <> "" Then
            UseFileB6.Enabled = True
            UseFileB6.Text = "6: " + UFileB(6)
        Else
            UseFileB6.Enabled = False
            UseFileB6.Text = ""
        End If
        ' Resets the flag checked by UseFileB_Popup, just as KnewUFileA is reset for list A.
        KnewUFileB = 0
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub Bars3VRMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '============================================= 08/08/22
        '      処理概要=「Bars3VRのメニューウインドウ」をロード時の処理
        '      戻り値=なし
        '=========================================================
        Dim P, P1, P2, P3, P4, P5 As String
        ' DirOpen starts at the folder the executable was launched from.
        DirOpen = Application.StartupPath
        Mprop = 14
        P = "トラス、ラーメン、両者混合で振動外力への応答変化を解析"
        P1 = "Bars3Dの構造データを使用"
        P2 = "振動外力は任意に設定可能"
        P3 = "ＭＫ型およびＭＣＫ型の振動方程式に対応"
        P4 = "［ＭＫ型］ Ｍｕ'' + Ｋｕ = ｆ"
        P5 = "［ＭＣＫ型］ Ｍｕ'' ＋ Ｃｕ' ＋ Ｋｕ ＝ ｆ"
        'ＭK型以外もあることに注意
        Cr = vbCrLf
        P = P + Cr + Cr + P1 + Cr + P2 + Cr + Cr + P3
        P = P + Cr + P4 + Cr + P5
        P1 = "Ｍ：質量マトリックス"
        P2 = "Ｃ：減衰マトリックス"
        P3 = "Ｋ：剛性マトリックス"
        P4 = "ｆ：振動外力（加速度設定も可能）"
        P = P + Cr + Cr + P1 + Cr + P2
        ' The label ends up with four blocks separated by blank lines: the summary line, the two
        ' data-source lines, the three equation lines, and the four matrix legends.
        Label1.Text = P + Cr + P3 + Cr + P4

        ' Both options default to on before OptFileIn runs, so the values in place after it
        ' returns decide the check marks; only the on state is applied here, and an off value
        ' leaves each item's Checked as it already was.
        KdataBackup = 1 'バックアップファイル作成有
        MultiColor = 1  '材料区分別色分け有

        OptFileIn()             'ｵﾌﾟｼｮﾝ・ﾌｧｲﾙの読み込み
        If KdataBackup > 0 Then MenuItem2.Checked = True  'バックアップファイル作成
        If MultiColor > 0 Then MenuItem3.Checked = True   '材料区分別色分け
        ' Each list is loaded before its submenu is built, because UFileAtreat and UFileBtreat
        ' only read UFileA and UFileB; reversing the order would label the items from whatever the
        ' lists held before.
        UseFileAIn()
        UFileAtreat()
        UseFileBIn()
        UFileBtreat()
    End Sub


    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuFileA0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileA0.Click
        '============================================= 02/02/05
        Dim InMatrix As New AnalVDat6a
        ' Opens the same AnalVDat6a form as the list-A recent entries, but leaves Fstruct and
        ' InOut as they are.
        InMatrix.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuFileA1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileA1.Click

        '============================================= 02/02/05
        Dim Dat3 As New Bars3VRDat3
        Dat3.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuFileA2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileA2.Click

        '============================================= 02/02/05
        '計算用ファイルへ保存
        Dim Fstruct1 As String
        ' Fstruct1 starts empty so it is defined even when Fstruct is blank; in that case Fm keeps
        ' its earlier value and the save form opens with whatever name was last set.
        Fstruct1 = ""
        If Fstruct <> "" Then
            FileName(Fstruct, Fstruct1)
            ' The calculation file name is the FileName result with "VR.dat" appended, so a result
            ' of "Truss1" gives "Truss1VR.dat".
            Fm = Fstruct1 + "VR.dat" '計算用ファイル名
        End If
        KindVEqua = 0 'ＭＫ型'振動方程式の形：KindVEqua=0
        ' InOut 1 together with AnalDat6 is the same save combination MenuFile2 uses.
        InOut = 1
        Dim DatSave As New AnalDat6
        DatSave.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuFileA3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileA3.Click

        '確認用に構造図を下書きする。
        Elem3DPrep()
        ' Elem3DPrep runs before the drawing form is created, so whatever it prepares is in place
        ' when Bars3VRDraw first shows.
        Dim Dista3 As New Bars3VRDraw
        Dista3.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuFile0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile0.Click

        '============================================= 02/02/05
        '２つ以上のデータがすでにある場合は新規データの保存を
        'どうするかたずね、変更可能にする。
        Dim ireturn As Integer
        ' A No cancels the read; any other value goes on to the read form.
        Call DataStoreCheck(ireturn)
        If ireturn <> MsgBoxResult.No Then
            ' InOut 0 with AnalDat6 matches UFileBOpen, which opens the same form for a chosen
            ' recent file.
            InOut = 0
            Dim InDat As New AnalDat6
            InDat.Show()
        Else
            Exit Sub
        End If
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile1.Click

        '============================================= 02/02/05
        Dim EDat1 As New Bars3VRDat1
        EDat1.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile2.Click

        '============================================= 02/02/05
        InOut = 1
        ' Same form as the read path; InOut = 1 set just above is what separates this save from a
        ' read.
        Dim DatSave As New AnalDat6
        DatSave.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCal.Click

        '============================================= 02/02/05
        Dim ireturn As Integer
        ' Every calculation and post-processing item makes this same check first and stops on No.
        Call DataStoreCheck(ireturn)
        If ireturn = MsgBoxResult.No Then Exit Sub
        ' KindBatch is 0 here and 1 in MenuCalB, which opens Bars3VRCalB instead of Bars3VRCalc.
        KindBatch = 0
        Dim Cal1 As New Bars3VRCalc
        Cal1.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDisp.Click

        '============================================= 02/02/05
        Dim ireturn As Integer
        Call DataStoreCheck(ireturn)
        If ireturn = MsgBoxResult.No Then Exit Sub
        ' Seven post-processing items share the Bars3VRPost form and differ only in KindPost: 1
        ' here, 2 MenuStDraw, 3 MenuGraph, 4 MenuAnimate, 5 MenuFourier, 6 MenuPostM and 7
        ' MenuPostKD.
        KindPost = 1
        Dim KDraw As New Bars3VRPost
        KDraw.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuStDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuStDraw.Click

        '============================================= 02/02/05
        Dim ireturn As Integer
        Call DataStoreCheck(ireturn)
        If ireturn = MsgBoxResult.No Then Exit Sub
        KindPost = 2
        Dim StDraw As New Bars3VRPost
        StDraw.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuGraph.Click

        '============================================= 02/02/05
        Dim ireturn As Integer
        Call DataStoreCheck(ireturn)
        If ireturn = MsgBoxResult.No Then Exit Sub
        KindPost = 3
        Dim KGraph As New Bars3VRPost
        KGraph.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuAnimate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAnimate.Click

        '============================================= 02/02/05
        Dim ireturn As Integer
        Call DataStoreCheck(ireturn)
        If ireturn = MsgBoxResult.No Then Exit Sub
        ' Each item opens a fresh Bars3VRPost, but KindPost is shared, so it holds only the value
        ' set by the most recent item.
        KindPost = 4
        Dim Animate As New Bars3VRPost
        Animate.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuFourier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFourier.Click

        '============================================= 02/02/05
        Dim ireturn As Integer
        Call DataStoreCheck(ireturn)
        If ireturn = MsgBoxResult.No Then Exit Sub
        KindPost = 5
        Dim Excite As New Bars3VRPost
        Excite.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuPostM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostM.Click

        '============================================= 02/02/05
        Dim ireturn As Integer
        Call DataStoreCheck(ireturn)
        If ireturn = MsgBoxResult.No Then Exit Sub
        KindPost = 6
        Dim PostM As New Bars3VRPost
        PostM.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuPostKD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostKD.Click

        '============================================= 02/02/05
        Dim ireturn As Integer
        Call DataStoreCheck(ireturn)
        If ireturn = MsgBoxResult.No Then Exit Sub
        ' Uses KindPost 7 with the same form; the local name PostM is reused from MenuPostM and
        ' carries no meaning of its own.
        KindPost = 7
        Dim PostM As New Bars3VRPost
        PostM.Show()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub MenuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEnd.Click

        '============================================= 02/02/05
        Dim ireturn As Integer
        ' After the check, the End statement stops the process at once without raising FormClosing
        ' events in any open window.
        Call DataStoreCheck(ireturn)
        If ireturn = MsgBoxResult.No Then Exit Sub
        End
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub UseFileA_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseFileA.Popup
        '============================================= 02/06/17
        If KnewUFileA > 0 Then UFileAtreat()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub UseFileB_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseFileB.Popup
        '============================================= 02/06/17
        If KnewUFileB > 0 Then UFileBtreat()
    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub UseFileA1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA1.Click
        '============================================= 02/06/17
        UFileAOpen(1)
    End Sub

    ''' <summary>
    ''' Each A handler passes its own slot number, which must match the index UFileAtreat used for
    ''' that item's text.
    ''' </summary>
    Private Sub UseFileA2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA2.Click
        '============================================= 02/06/17
        UFileAOpen(2)

    End Sub

    Private Sub UseFileA3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA3.Click
        '============================================= 02/06/17
        UFileAOpen(3)

    End Sub

    Private Sub UseFileA4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA4.Click
        '============================================= 02/06/17
        UFileAOpen(4)
    End Sub

    Private Sub UseFileA5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA5.Click
        '============================================= 02/06/17

        UFileAOpen(5)
    End Sub

    Private Sub UseFileA6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA6.Click
        '============================================= 02/06/17

        UFileAOpen(6)
    End Sub

    ''' <summary>
    ''' Same arrangement for list B: item n opens UFileB(n) through UFileBOpen.
    ''' </summary>
    Private Sub UseFileB1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB1.Click
        '============================================= 02/06/17
        UFileBOpen(1)

    End Sub

    Private Sub UseFileB2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB2.Click
        '============================================= 02/06/17
        UFileBOpen(2)

    End Sub

    Private Sub UseFileB3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB3.Click
        '============================================= 02/06/17
        UFileBOpen(3)

    End Sub

    Private Sub UseFileB4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB4.Click
        '============================================= 02/06/17
        UFileBOpen(4)

    End Sub

    Private Sub UseFileB5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB5.Click
        '============================================= 02/06/17
        UFileBOpen(5)

    End Sub

    Private Sub UseFileB6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB6.Click
        '============================================= 02/06/17
        UFileBOpen(6)

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        '//////////////////////////////////////////////////////////////////////
        '============================================= 02/06/17
        If MenuItem2.Checked = True Then
            ' The check mark and KdataBackup are flipped together so the menu and the flag stay in
            ' step.
            MenuItem2.Checked = False
            KdataBackup = 0
        Else
            MenuItem2.Checked = True
            KdataBackup = 1
        End If
        ' OptFileOut is called on every toggle, so the new setting is written out at once rather
        ' than at exit.
        OptFileOut()
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        '//////////////////////////////////////////////////////////////////////
        '============================================= 02/06/17
        If MenuItem3.Checked = True Then
            ' Same toggle for MultiColor, with 1 for on and 0 for off, written out the same way
            ' below.
            MenuItem3.Checked = False
            MultiColor = 0
        Else
            MenuItem3.Checked = True
            MultiColor = 1
        End If
        OptFileOut()
    End Sub

    Private Sub MenuCalB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCalB.Click
        '============================================= 02/12/11
        Dim ireturn As Integer
        Call DataStoreCheck(ireturn)
        If ireturn = MsgBoxResult.No Then Exit Sub
        ' KindBatch 1 pairs with the Bars3VRCalB form, as 0 pairs with Bars3VRCalc in MenuCal.
        KindBatch = 1
        Dim CalB As New Bars3VRCalB
        CalB.Show()
    End Sub

#End Region
End Class
