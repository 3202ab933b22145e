Imports System.IO

''' <summary>計算: the single run through Bars3VRCal2 and the batch run through Bars3VRCalB.</summary>
Public Class CalcTests

    <Fact>
    Public Sub GeneralResponseRunWritesTheResultFile()
        Dim dir = Sample()
        Dim rep = RunCalc(dir, "frameVR.dat", "1", "0.01", "10", "10")
        Assert.Equal(Path.Combine(dir, "frameVR.rep"), rep)
        Assert.StartsWith("計算確認: 計算が終了しました。", Messages.Single())
        Assert.Equal("計算打切り時間, 1", LineOf(rep, "計算打切り時間"))
        Assert.Equal("出力時間間隔の倍率, 10", LineOf(rep, "出力時間間隔の倍率"))
        ' Results at step 0 and every 10 steps up to step 100.
        Assert.Equal(11, File.ReadAllLines(rep).Count(Function(l) l.StartsWith("＜時間メッシュ番号、時間＞")))
        Assert.Equal("＜時間メッシュ番号、時間＞, 100, 1", LineOf(rep, "＜時間メッシュ番号"))
        ' The load of 10 in X at node 2 acts from row 1 of the table, at step 1 x NstepF.
        Assert.StartsWith("Ｆvx,       10,                 2,          .1", LineOf(rep, "Ｆvx"))
    End Sub

    <Fact>
    Public Sub DamperBetweenTwoNodesActsAlikeWhicheverEndComesFirst()
        Dim dir = Sample()
        ' Node 3 is lowered, so a damper from node 2 to node 3 runs askew in X and Z.
        Dim st = Path.Combine(dir, "frame.txt")
        File.WriteAllText(st, File.ReadAllText(st).Replace("3,4,0,3", "3,4,0,2"))
        Dim dat = Path.Combine(dir, "frameVR.dat")
        Dim text = File.ReadAllText(dat).Replace("ダンパー数, 0", "ダンパー数, 1")
        Dim peaks As New List(Of Single)
        ' Each pass rewrites frameVR.dat from the same text, so the two runs differ only in which
        ' end node of the damper comes first.
        For Each ends In {"2,  3", "3,  2"}
            File.WriteAllText(dat, text.Replace("材料データ数, 1" & vbLf, "材料データ数, 1" & vbLf &
                "＜ダンパーデータ＞" & vbLf & " 1,  " & ends & ",  0,  0,  0,  500" & vbLf))
            ' The second comma-separated field of the 全δ line is the value compared. The two runs
            ' must agree within a relative 1e-4.
            peaks.Add(CSng(LineOf(RunCalc(dir, "frameVR.dat", "1", "0.01", "10", "10"), "全δ").Split(","c)(1)))
        Next
        Assert.True(Math.Abs(peaks(0) - peaks(1)) <= 0.0001 * peaks(0), peaks(0) & " / " & peaks(1))
    End Sub

    <Fact>
    Public Sub ConditionsThatWouldStopTheRunAreRefused()
        Dim dir = Sample()
        ' Each case zeroes one condition. The refused run leaves Bars3VRCal2 open, so it is closed
        ' before the next case starts.
        For Each c In {({"0", "0.01", "10", "10"}, "計算打切り時間"), ({"1", "0", "10", "10"}, "計算打切り時間"),
                       ({"1", "0.01", "0", "10"}, "振動外力時間間隔"), ({"1", "0.01", "10", "0"}, "振動外力時間間隔")}
            RunCalc(dir, "frameVR.dat", c.Item1)
            Assert.StartsWith("入力エラー: " & c.Item2, Messages.Single())
            Opened(Of Bars3VRCal2)().Close()
        Next
        ' Frequency-response data is checked against its own three conditions, and each zero is
        ' refused with the message named for that condition.
        For Each c In {({"0", "50", "0.001"}, "最大繰返し数"), ({"50", "0", "0.001"}, "最大繰返し数"), ({"50", "50", "0"}, "収束判定誤差比率")}
            RunCalc(dir, "frameFR.dat", c.Item1)
            Assert.StartsWith("入力エラー: " & c.Item2, Messages.Single())
            Opened(Of Bars3VRCal2)().Close()
        Next
        ' A refused condition must stop the run before any result file is written.
        Assert.False(File.Exists(Path.Combine(dir, "frameVR.rep")))
        Assert.False(File.Exists(Path.Combine(dir, "frameFR.rep")))
    End Sub

    <Fact>
    Public Sub BatchRunsEachFileAndReportsTheOneItRefuses()
        Dim dir = Sample()
        ' The single runs give reference results. Their files are deleted so that the batch must
        ' write them again.
        Dim one = File.ReadAllLines(RunCalc(dir, "frameVR.dat", "1", "0.01", "10", "10"))
        Dim oneFR = File.ReadAllLines(RunCalc(dir, "frameFR.dat", "50", "50", "0.001"))
        File.Delete(Path.Combine(dir, "frameVR.rep"))
        File.Delete(Path.Combine(dir, "frameFR.rep"))
        ' KindBatch = 1 makes each Cal3 run finish without its end message, so the messages are
        ' frame.txt's data error followed by the batch summary.
        KindBatch = 1
        Using ans As New Answerer()
            Dim calB As New Bars3VRCalB
            calB.Show()
            ' Both the time-response and the frequency-response conditions are filled in, so one
            ' batch can run both kinds of file.
            For Each t In {calB.TextBox1, calB.TextBox2, calB.TextBox3, calB.TextBox4, calB.TextBox5, calB.TextBox6, calB.TextBox7}.Zip(
                    {"1", "0.01", "10", "10", "50", "50", "0.001"}, Function(b, v) Tuple.Create(b, v))
                t.Item1.Text = t.Item2
            Next
            ' frame.txt is a structure file rather than analysis data, so it is refused and
            ' reported while the other two still run.
            calB.TextBox8.Lines = {"frameVR.dat", "frameFR.dat", "frame.txt"}.Select(Function(n) Path.Combine(dir, n)).ToArray()
            calB.Button1.PerformClick()
            Assert.Equal("データエラー: データファイルが違います！", ans.Messages(0))
            Dim res = ans.Messages.Last()
            Assert.Contains("frameVR.dat : 計算終了", res)
            Assert.Contains("frameFR.dat : 計算終了", res)
            Assert.Contains("frame.txt : 構造データファイルを読み込めません！", res)
        End Using
        Dim batch = File.ReadAllLines(Path.Combine(dir, "frameVR.rep"))
        ' Lines starting with END are left out of the comparison, and every other line of the
        ' batch result must match the single run exactly.
        Assert.Equal(one.Where(Function(l) Not l.StartsWith("END")), batch.Where(Function(l) Not l.StartsWith("END")))
        Dim batchFR = File.ReadAllLines(Path.Combine(dir, "frameFR.rep"))
        Assert.Equal(oneFR.Where(Function(l) Not l.StartsWith("END")), batchFR.Where(Function(l) Not l.StartsWith("END")))
    End Sub

End Class
