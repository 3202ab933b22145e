Imports System.IO

''' <summary>後処理: each job from Bars3VRPost on result files of the sample model.</summary>
Public Class PostTests

    ''' <summary>
    ''' A fresh sample is run with cond in the first four calculation boxes, since frameVR.dat has
    ''' KAnal 0, and the result file path comes back.
    ''' </summary>
    Private Shared Function Rep(ByVal ParamArray cond() As String) As String
        Dim dir = Sample()
        Return RunCalc(dir, "frameVR.dat", cond)
    End Function

    ''' <summary>
    ''' Each stored step starts with a time-mesh header line, so counting those lines counts the
    ''' steps in the file.
    ''' </summary>
    Private Shared Function Blocks(ByVal file As String) As Integer
        Return IO.File.ReadAllLines(file).Count(Function(l) l.StartsWith("＜時間メッシュ番号、時間＞"))
    End Function

    <Fact>
    Public Sub DisplacementViewOfTheLastStepOffTheOutputGridAndOfStepZero()
        ' A step of 0.01 up to time 1 gives 100 steps, and the fourth value spaces the stored
        ' steps at 30, so the last step, 100, falls between that spacing and is still written.
        Dim r = Rep("1", "0.01", "10", "30")
        Post(1, Fm, r)
        Dim pos5 = Opened(Of Bars3VRPos5)()
        ' TextBox1 takes the step number, and Button1 opens the displacement view for it.
        pos5.TextBox1.Text = "100"
        pos5.Button1.PerformClick()
        Dim pos6 = Opened(Of Bars3VRPos6)()
        ' Node 2 at step 100 (time 1) in the result file.
        Dim row = File.ReadAllLines(r).SkipWhile(Function(l) Not l.StartsWith("＜時間メッシュ番号、時間＞, 100,")) _
            .SkipWhile(Function(l) l <> "＜変位データ＞").Skip(3).First().Split(","c)
        Assert.Equal(CSng(row(2)), Tdisp(2, 1))
        ' A zoom frame dragged up and left keeps its press point as a corner, and a middle click
        ' without a move keeps the pan.
        Assert.Equal({150.0F, 170.0F, 250.0F, 250.0F}, DragUpLeft(pos6.PictureBox1))
        Assert.Equal({60.0F, 60.0F}, PanThenClick(pos6, pos6.PictureBox1))
        pos6.Close()
        ' At step 0 nothing has moved yet, and the displacements are drawn at scale 1.
        pos5.TextBox1.Text = "0"
        pos5.Button1.PerformClick()
        Assert.Equal(1.0F, DispRatio)
        Opened(Of Bars3VRPos6)().Close()
        ' 最大値データ lists the displacement rows from 全δ on, after the one load row (Ｆvx).
        Using ans As New Answerer()
            ' The Answerer records the single box that Button3 shows with the maximum values.
            pos5.Button3.PerformClick()
            Assert.Contains("全δ,", ans.Messages.Single())
            Assert.Contains("δX,", ans.Messages.Single())
            Assert.DoesNotContain("＜応力・軸力等の最大・最小値データ＞", ans.Messages.Single())
        End Using
        pos5.Close()
    End Sub

    <Fact>
    Public Sub StressViewOpensForEachVariable()
        Dim r = Rep("1", "0.01", "10", "10")
        Post(2, Fm, r)
        Dim pos5 = Opened(Of Bars3VRPos5)()
        pos5.TextBox1.Text = "50"
        Dim shown = 0
        ' Radio buttons are gathered both inside group boxes and directly on the form, and hidden
        ' ones are skipped; eight are visible for this model.
        For Each rb In pos5.Controls.OfType(Of GroupBox)().SelectMany(Function(g) g.Controls.OfType(Of RadioButton)()) _
                .Concat(pos5.Controls.OfType(Of RadioButton)()).Where(Function(b) b.Visible)
            rb.Checked = True
            pos5.Button1.PerformClick()
            Dim pos3 = Opened(Of Bars3VRPos3)()
            Assert.True(Kvalue > 0)
            ' The zoom and pan checks run on the first view only, since every choice opens the
            ' same form type.
            If shown = 0 Then
                Assert.Equal({150.0F, 170.0F, 250.0F, 250.0F}, DragUpLeft(pos3.PictureBox1))
                Assert.Equal({60.0F, 60.0F}, PanThenClick(pos3, pos3.PictureBox1))
            End If
            pos3.Close()
            shown += 1
        Next
        Assert.Equal(8, shown)
        pos5.Close()
    End Sub

    <Fact>
    Public Sub AnimationPlaysAndSavesItsPictures()
        Dim r = Rep("1", "0.01", "10", "10")
        Post(4, Fm, r)
        Dim pos9 = Opened(Of Bars3VRPos9)()
        Using ans As New Answerer()
            ' TextBox7 is set to 0 before playing, and the last box recorded must be the
            ' completion message; Button6 and Button7 run under the same Answerer so any box they
            ' raise is closed.
            pos9.TextBox7.Text = "0"
            pos9.Button1.PerformClick()
            Assert.Equal("動作終了: アニメーションが終了しました！", ans.Messages.Last())
            pos9.Button6.PerformClick()
            pos9.Button7.PerformClick()
        End Using
        pos9.Close()
        ' Stored steps 0, 10, up to 100 make 11 frames, hence at least 11 pictures beside the
        ' result file.
        Assert.True(Directory.GetFiles(Path.GetDirectoryName(r), "*.jpg").Length >= 11)
    End Sub

    <Fact>
    Public Sub AnimationRefitsItsScaleToANewRatioAndKeepsTheZoomFrameCorner()
        Dim r = Rep("1", "0.01", "10", "10")
        Post(4, Fm, r)
        Dim pos9 = Opened(Of Bars3VRPos9)()
        Dim span = XaxisMax - XaxisMin
        ' Str gives the hundredfold ratio with a leading space, and Button10 refits the view to
        ' it, so the x-axis range must more than double.
        pos9.TextBox4.Text = Str(100 * DispRatio)
        Using New Answerer()
            pos9.Button10.PerformClick()
        End Using
        Assert.True(XaxisMax - XaxisMin > 2 * span, span & " / " & (XaxisMax - XaxisMin))
        Assert.Equal({150.0F, 170.0F, 250.0F, 250.0F}, DragUpLeft(pos9.PictureBox1))
        pos9.Close()
    End Sub

    <Fact>
    Public Sub FrequencyAnalysisWritesItsFileAndRefusesAFrequencyResult()
        Dim r = Rep("1", "0.01", "10", "10")
        Post(5, Fm, r)
        Dim posF = Opened(Of Bars3VRPosF)()
        ' TextBox1 is set to 2 before Button1 writes the Fourier file, named with -FT.txt, into
        ' Fgraph.
        posF.TextBox1.Text = "2"
        Using New Answerer()
            posF.Button1.PerformClick()
        End Using
        posF.Close()
        Assert.True(File.Exists(Fgraph))
        Assert.EndsWith("-FT.txt", Fgraph)
        ' frameFR.dat has KAnal 1, so its three conditions fill the other three boxes, and job 5
        ' refuses the frequency result it gives.
        Dim fr = RunCalc(Path.GetDirectoryName(r), "frameFR.dat", "50", "50", "0.001")
        Using ans As New Answerer()
            Post(5, Fm, fr)
            Assert.Equal("ファイルエラー: 周波数応答のフーリエ変換には対応していません！", ans.Messages.Single())
        End Using
    End Sub

    <Fact>
    Public Sub RoundingCopiesEveryBlockOffTheOutputGrid()
        Dim r = Rep("1", "0.01", "10", "30")
        Dim before = File.ReadAllLines(r)
        Using ans As New Answerer()
            ' Job 6 rewrites the result file in place and keeps every line, including the last
            ' step, which falls between the 30-step spacing.
            Post(6, Fm, r)
            Assert.Equal("ファイル出力理完了: 端数処理した解析結果のファイル出力が終了しました。", ans.Messages.Last())
        End Using
        Dim after = File.ReadAllLines(r)
        Assert.Equal(5, Blocks(r))
        Assert.Equal(before.Length, after.Length)
        ' The row name of the last 全δ line survives rounding.
        Assert.Equal(before.Last(Function(l) l.StartsWith("全δ")).Split(","c)(0), after.Last(Function(l) l.StartsWith("全δ")).Split(","c)(0))
        ' A stress row keeps the calculation's five fields; only the value (field 1) is rounded.
        Dim source = before.Last(Function(l) l.StartsWith("軸σf max")).Split(","c)
        Dim rounded = LineOf(r, "軸σf max").Split(","c)
        Assert.Equal({source(0), source(2), source(3), source(4)}, {rounded(0), rounded(2), rounded(3), rounded(4)})
    End Sub

    <Fact>
    Public Sub KeyValuesAreShownAndCopiedForALoadInOneDirection()
        Dim r = Rep("1", "0.01", "10", "10")
        ' The box is answered Yes, and the clipboard then holds the same δX line as the message.
        Using ans As New Answerer(DialogResult.Yes)
            Post(7, Fm, r)
            Dim msg = ans.Messages.Single()
            Assert.StartsWith("解析結果の主要値表示: ", msg)
            Assert.Contains(LineOf(r, "δX"), msg)
            Assert.Contains(LineOf(r, "捩りτp max"), msg)
            Assert.Contains(LineOf(r, "δX"), Clipboard.GetText())
        End Using
    End Sub

    ''' <summary>グラフデータの作成 for nodes 1, 2 and 3 in the given component.</summary>
    Private Shared Function Graph(ByVal r As String, ByVal radio As Integer) As String()
        ' Job 3 opens Bars3VRPos7, where TextBox1 takes the number of nodes and the radio buttons
        ' the component; Bars3VRPos8 then lists that many rows, whose second column takes the node
        ' numbers.
        Post(3, Fm, r)
        Dim pos7 = Opened(Of Bars3VRPos7)()
        pos7.TextBox1.Text = "3"
        Dim radios = {pos7.RadioButton1, pos7.RadioButton2, pos7.RadioButton3}
        radios(radio - 1).Checked = True
        pos7.Button1.PerformClick()
        Dim pos8 = Opened(Of Bars3VRPos8)()
        Dim t = CType(pos8.DataGrid1.DataSource, DataTable)
        For i = 0 To 2
            t.Rows(i)(1) = CStr(i + 1)
        Next
        Using New Answerer()
            pos8.Button1.PerformClick()
        End Using
        ' Button1 writes the graph file, whose name Fgraph then holds.
        Return File.ReadAllLines(Fgraph)
    End Function

    <Fact>
    Public Sub GraphDataHoldsTheChosenNodesComponent()
        ' 0.5 over 0.001 is 500 steps stored every 10, so 51 rows follow eight header lines, and
        ' row 7 + 10 is step 100.
        Dim r = Rep("0.5", "0.001", "100", "10")
        Dim g = Graph(r, 1)
        Assert.Equal("対象変数,δX", g(5))
        Assert.Equal(51 + 8, g.Length)
        Dim row = g(7 + 10).Split(","c)
        Dim disp = File.ReadAllLines(r).SkipWhile(Function(l) Not l.StartsWith("＜時間メッシュ番号、時間＞, 100,")) _
            .SkipWhile(Function(l) l <> "＜変位データ＞").Skip(3).First().Split(","c)
        Assert.Equal(CSng(disp(2)), CSng(row(2)))
    End Sub

    <Fact>
    Public Sub GraphDataRefusesANodeAboveNpointAndGoesBack()
        Dim r = Rep("1", "0.01", "10", "10")
        Post(3, Fm, r)
        Dim pos7 = Opened(Of Bars3VRPos7)()
        pos7.TextBox1.Text = "1"
        pos7.RadioButton3.Checked = True
        pos7.Button1.PerformClick()
        Dim pos8 = Opened(Of Bars3VRPos8)()
        ' The sample has four nodes, so node 5 is above Npoint.
        CType(pos8.DataGrid1.DataSource, DataTable).Rows(0)(1) = "5"
        Using ans As New Answerer()
            pos8.Button1.PerformClick()
            Assert.Equal("入力エラー: 節点番号が間違っています！", ans.Messages.Single())
        End Using
        ' Button2 goes back to Bars3VRPos7, which still shows the count and component chosen
        ' before.
        pos8.Button2.PerformClick()
        Dim back = Opened(Of Bars3VRPos7)()
        Assert.Equal("1", back.TextBox1.Text)
        Assert.True(back.RadioButton3.Checked)
        back.Close()
    End Sub

    <Fact>
    Public Sub GraphCountAboveTwentyIsRefused()
        Dim r = Rep("1", "0.01", "10", "10")
        ' Npoint is raised to 30 so that 21 nodes fails on the limit of 20, not on the node count.
        Npoint = 30
        Post(3, Fm, r)
        Dim pos7 = Opened(Of Bars3VRPos7)()
        pos7.TextBox1.Text = "21"
        Using ans As New Answerer()
            pos7.Button1.PerformClick()
            Assert.StartsWith("入力エラー: 節点の数は1～20", ans.Messages.Single())
        End Using
        pos7.Close()
    End Sub

    <Fact>
    Public Sub ExplainButtonOpensTheMouseHelp()
        Dim r = Rep("1", "0.01", "10", "10")
        Post(4, Fm, r)
        Dim pos9 = Opened(Of Bars3VRPos9)()
        ' Button11 opens the MouseShift help, and that form's Button1 disposes it.
        pos9.Button11.PerformClick()
        Dim help = Opened(Of MouseShift)()
        Assert.Contains("Shift＋左ボタンでドラッグ", help.Label1.Text)
        help.Button1.PerformClick()
        Assert.True(help.IsDisposed)
        pos9.Close()
    End Sub

End Class
