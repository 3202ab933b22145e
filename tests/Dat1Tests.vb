''' <summary>データ > データ入力・修正: Bars3VRDat1 and its hand-over to Bars3VRDat2.</summary>
Public Class Dat1Tests

    <Fact>
    Public Sub SettingsAreStoredAndTheArraysSizedForDat2()
        ' ReadData loads frameVR.dat and then its structure file, so the form opens on the
        ' sample's title and on RadioButton2, as the checks below show.
        Dim dir = Sample()
        ReadData(dir, "frameVR.dat")
        Dim dat1 As New Bars3VRDat1
        dat1.Show()
        Assert.Equal("門形ラーメン（サンプル）", dat1.TextBox1.Text)
        Assert.True(dat1.RadioButton2.Checked)
        ' One damper, 20 time steps and two force nodes are asked for, with RadioButton4 chosen,
        ' which KindDamp then reports as 1.
        dat1.RadioButton4.Checked = True
        dat1.TextBox4.Text = "1"
        dat1.TextBox5.Text = "20"
        dat1.TextBox7.Text = "2"
        ' Button1 checks and stores the settings, disposes this form and opens Bars3VRDat2 in its
        ' place.
        dat1.Button1.PerformClick()
        Assert.True(dat1.IsDisposed)
        Assert.NotNull(Opened(Of Bars3VRDat2)())
        Assert.Equal(1, KdataChange)
        Assert.Equal(1, KindDamp)
        ' Arrays are sized from the counts: Cmatrix to the sample's matrix order of 12, and KPdamp
        ' to the one damper.
        Assert.Equal(12, Cmatrix.GetUpperBound(0))
        Assert.Equal(1, KPdamp.GetUpperBound(0))
        Assert.Equal(4, DataDamp.GetUpperBound(1))
        ' The loaded node and its X flag stay; the new node has none, so one load remains.
        Assert.Equal(2, KPvib(1))
        Assert.Equal(1, JLoadVib(1, 1))
        Assert.Equal(0, KPvib(2))
        Assert.Equal(1, NLvib)
        ' Raising the sample's 10 time steps to 20 keeps step 1 at 10 and leaves the new step 11
        ' at 0.
        Assert.Equal(20, FLvibTime.GetUpperBound(0))
        Assert.Equal(10.0F, FLvibTime(1, 1))
        Assert.Equal(0.0F, FLvibTime(11, 1))
    End Sub

    <Fact>
    Public Sub NodesPastedIntoATableWithNoDirectionYetAreStoredOnNext()
        Dim dir = Sample()
        ReadData(dir, "frameVR.dat")
        Dim dat1 As New Bars3VRDat1
        dat1.Show()
        dat1.Button1.PerformClick()
        Dim dat2 = Opened(Of Bars3VRDat2)()
        ' Clearing the sample's only direction flag gives the table with no direction that this
        ' test pastes into, and the two Button1 clicks move dat2 on to the node page that Label1
        ' names.
        JLoadVib(1, 1) = 0
        dat2.Button1.PerformClick()
        dat2.Button1.PerformClick()
        ' Node 2 with X and Y is pasted with the paste button.
        dat2.DataGrid1.CurrentCell = dat2.DataGrid1(1, 0)
        Clipboard.SetText("2" & vbTab & "1" & vbTab & "1")
        Using New Answerer()
            dat2.Button5.PerformClick()
        End Using
        Assert.Equal("振動外力節点データの入力", dat2.Label1.Text)
        Assert.Equal(1, JLoadVib(1, 2))
        ' Next stores the pasted row, so the sample's load and the pasted one make two.
        dat2.Button1.PerformClick()
        Assert.Equal(2, NLvib)
        Assert.Equal(3, dat2.DataGrid1.ColumnCount)
        dat2.Close()
    End Sub

    <Fact>
    Public Sub OutOfRangeValuesAreRefusedAndNothingIsStored()
        Dim dir = Sample()
        ReadData(dir, "frameVR.dat")
        ' Each case breaks one field: a negative damper count, zero time steps or zero force
        ' nodes.
        For Each c In {({"-1", "10", "1"}, "ダンパー数"), ({"0", "0", "1"}, "振動外力の時間メッシュ数"), ({"0", "10", "0"}, "振動外力の節点数")}
            Using ans As New Answerer()
                Dim dat1 As New Bars3VRDat1
                dat1.Show()
                dat1.TextBox4.Text = c.Item1(0)
                dat1.TextBox5.Text = c.Item1(1)
                dat1.TextBox7.Text = c.Item1(2)
                dat1.Button1.PerformClick()
                Assert.StartsWith("入力エラー: " & c.Item2, ans.Messages.Single())
                dat1.Close()
            End Using
        Next
        Using ans As New Answerer()
            Dim dat1 As New Bars3VRDat1
            dat1.Show()
            dat1.RadioButton6.Checked = True
            dat1.TextBox6.Text = "0"
            dat1.Button1.PerformClick()
            Assert.StartsWith("入力エラー: 振動外力の周波数", ans.Messages.Single())
            dat1.Close()
        End Using
        ' KdataChange still at 0, with the sample's KAnal and NvibTime unchanged, shows that no
        ' refused entry wrote anything.
        Assert.Equal(0, KdataChange)
        Assert.Equal(0, KAnal)
        Assert.Equal(10, NvibTime)
    End Sub

    <Fact>
    Public Sub WithoutMatrixDataItSaysSoAndCloses()
        Sample()
        ' With Norder at 0 the form reports the missing matrix data from Show and disposes itself.
        Norder = 0
        Using ans As New Answerer()
            Dim dat1 As New Bars3VRDat1
            dat1.Show()
            Assert.Equal("操作エラー: マトリックスデータが読み込まれていません。", ans.Messages.Single())
            Assert.True(dat1.IsDisposed)
        End Using
    End Sub

End Class
