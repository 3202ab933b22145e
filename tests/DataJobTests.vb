Imports System.IO

''' <summary>The structure-file and data-file jobs of the Bars3Dデータ and データ menus.</summary>
Public Class DataJobTests

    ''' <summary>構造ファイル読み込み, as the menu opens it with the structure file in its dialog.</summary>
    Private Function ReadStructure() As String
        ' Deleting the sample's frameVR.dat lets the save tests see whether a matrix data file is
        ' written at all, and Show opens the one file dialog, which the Answerer accepts with
        ' Fstruct's name.
        Dim dir = Sample()
        File.Delete(Path.Combine(dir, "frameVR.dat"))
        Fstruct = Path.Combine(dir, "frame.txt")
        Using ans As New Answerer()
            Dim f As New AnalVDat6a
            f.Show()
            Assert.Equal(1, ans.FileDialogs)
        End Using
        Return dir
    End Function

    <Fact>
    Public Sub StructureFileIsReadAndListed()
        Dim dir = ReadStructure()
        Assert.Equal(4, Npoint)
        Assert.Equal(3, Nelem)
        ' A successful read puts the file first in UFileA and writes it as the first line of
        ' Bars3VRUFileA.tmp in DirOpen, the sample folder.
        Assert.Equal(Path.Combine(dir, "frame.txt"), UFileA(1))
        Assert.Equal(UFileA(1), File.ReadAllLines(Path.Combine(dir, "Bars3VRUFileA.tmp"))(0))
    End Sub

    ''' <summary>マトリックスデータ計算 with density 7.85, answering the save question.</summary>
    Private Sub ComputeMatrix(ByVal save As DialogResult)
        ' Yes goes to the form's first question and save to the second, which decides whether the
        ' matrix data is written to a file.
        Using ans As New Answerer(DialogResult.Yes, save)
            Dim dat3 As New Bars3VRDat3
            dat3.Show()
            dat3.DataGrid1.Rows(0).Cells(1).Value = "7.85"
            dat3.Button1.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub MatrixDataIsComputedAndSavedAsStructureNameVR()
        Dim dir = ReadStructure()
        ComputeMatrix(DialogResult.Yes)
        ' The saved name is the structure name plus VR, so frame.txt gives frameVR.dat, and
        ' RMmatrix(2) is written without a leading zero as .2041.
        Assert.Equal(12, Norder)
        Assert.Equal(2, NodeMatR(1))
        Assert.Equal(3, NodeMatR(12))
        Assert.Equal(0.2041F, RMmatrix(2), 4)
        Dim saved = Path.Combine(dir, "frameVR.dat")
        Assert.Equal(saved, Fm)
        Assert.Equal("行列の次数, 12", LineOf(saved, "行列の次数"))
        Assert.Equal(" 2,   .2041", LineOf(saved, " 2,"))
    End Sub

    <Fact>
    Public Sub SaveForAnalysisWritesStructureNameVRAsMKType()
        Dim dir = ReadStructure()
        ' Answering No keeps the matrix data in memory only, so the menu's save is the only writer
        ' of frameVR.dat here.
        ComputeMatrix(DialogResult.No)
        Assert.False(File.Exists(Path.Combine(dir, "frameVR.dat")))
        ' No vibration data yet, as on a fresh start.
        KAnal = 0 : NPvib = 0 : NLvib = 0 : NvibTime = 0
        Dim menu As New Bars3VRMenu
        menu.Show()
        Using New Answerer()
            ' MenuFileA2 names the file after the structure, writes equation type 0 and the
            ' structure path, and puts the file first in UFileB.
            menu.MenuFileA2.PerformClick()
        End Using
        menu.Close()
        Dim saved = Path.Combine(dir, "frameVR.dat")
        Assert.Equal(saved, Fm)
        Assert.Equal("方程式種類(0:MK型、1:MCK型), 0", LineOf(saved, "方程式種類"))
        Assert.Equal(" 2,   .2041", LineOf(saved, " 2,"))
        Assert.Equal("［Bars3D構造ﾌｧｲﾙ］," & Fstruct, LineOf(saved, "［Bars3D構造ﾌｧｲﾙ］"))
        Assert.Equal(saved, UFileB(1))
    End Sub

    <Fact>
    Public Sub StructureFileThatCannotBeOpenedOrReadIsNotListed()
        Dim dir = Sample()
        Dim st = Path.Combine(dir, "frame.txt")
        Dim cut = Path.Combine(dir, "cut.txt")
        File.WriteAllLines(cut, File.ReadAllLines(st).Take(8))
        For Each c In {(st, "オープンエラー: 指定されたデータファイルが開けません！"), (cut, "ファイルエラー: 構造データファイルを読み込めません！")}
            Fstruct = c.Item1
            ' For frame.txt an exclusive FileStream blocks the program's open; for cut.txt, which
            ' holds only the first eight lines, the lock is Nothing, which Using accepts, so the
            ' read fails instead.
            Using lock = If(c.Item1 = st, New FileStream(st, FileMode.Open, FileAccess.ReadWrite, FileShare.None), Nothing),
                    ans As New Answerer()
                Dim f As New AnalVDat6a
                f.Show()
                Assert.Equal(c.Item2, ans.Messages.Single())
            End Using
            ' Neither failed file reaches UFileA, and neither failure writes the settings files in
            ' the sample folder.
            Assert.NotEqual(c.Item1, UFileA(1))
        Next
        Assert.False(File.Exists(Path.Combine(dir, "Bars3VRUFileA.tmp")))
        Assert.False(File.Exists(Path.Combine(dir, "Bars3VibRes.tmp")))
    End Sub

    <Fact>
    Public Sub ElementsCrossingLevelAndUprightOnScreenAreDrawnFarthestFirst()
        ' Element 1 lies level on the screen, nearer the eye; element 2 stands upright through its
        ' middle, farther away.
        ReDim NNelem(2, 2), Xmodel(4), Zmodel(4)
        NNelem(1, 1) = 1 : NNelem(1, 2) = 2 : NNelem(2, 1) = 3 : NNelem(2, 2) = 4
        Xscreen = New Single() {0, 0, 10, 5, 5}
        Yscreen = New Single() {0, 5, 5, 0, 10}
        Ymodel = New Single() {0, -5, -5, 5, 5}
        KdrawElem = New Integer() {0, 1, 1}
        Rlenmodel = 10 : Eyeh = 0
        ' KEorder lists elements in drawing order from index 1, so element 2, the farther one, is
        ' drawn before element 1.
        ElemSort(1, 2)
        Assert.Equal(New Integer() {0, 2, 1}, KEorder)
    End Sub

    <Fact>
    Public Sub StructureIsDrawn()
        ReadStructure()
        Dim menu As New Bars3VRMenu
        menu.Show()
        menu.MenuFileA3.PerformClick()
        Dim draw = Opened(Of Bars3VRDraw)()
        ' DoEvents lets the new view paint before its image is read.
        Application.DoEvents()
        Dim bmp = CType(draw.PictureBox1.Image, Bitmap)
        Dim dark = 0
        ' Every second pixel each way is sampled, and more than 100 with brightness under 0.5 show
        ' that lines were drawn; the count is checked only after the forms are closed.
        For x = 0 To bmp.Width - 1 Step 2
            For y = 0 To bmp.Height - 1 Step 2
                If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then dark += 1
            Next
        Next
        ' A zoom frame dragged up and left keeps its press point as a corner, and a middle click
        ' without a move keeps the pan.
        Assert.Equal({150.0F, 170.0F, 250.0F, 250.0F}, DragUpLeft(draw.PictureBox1))
        Assert.Equal({60.0F, 60.0F}, PanThenClick(draw, draw.PictureBox1))
        draw.Close()
        menu.Close()
        Assert.True(dark > 100, "dark pixels: " & dark)
    End Sub

    <Fact>
    Public Sub RecentFileItemsReopenTheirFiles()
        Dim dir = ReadStructure()
        Dim menu As New Bars3VRMenu
        menu.Show()
        ' Npoint is zeroed so that the reread of the structure file is what sets it back to 4.
        Npoint = 0
        Using New Answerer()
            menu.UseFileA1.PerformClick()
            Assert.Equal(4, Npoint)
            ' The first UFileB entry is pointed at the frequency-response sample frameFR.dat,
            ' whose reading sets KAnal to 1 and FreqLVib to 2.
            UFileB(1) = Path.Combine(dir, "frameFR.dat")
            menu.UseFileB1.PerformClick()
        End Using
        menu.Close()
        Assert.Equal(1, KAnal)
        Assert.Equal(2.0F, FreqLVib)
    End Sub

    <Fact>
    Public Sub DataFileIsBackedUpReadAndSavedUnchanged()
        Dim dir = Sample()
        ' KdataBackup at 1 makes the read copy the file to frameVR.bak first, and InOut picks
        ' AnalDat6's job: 0 reads Fm and 1 writes it.
        KdataBackup = 1
        Fm = Path.Combine(dir, "frameVR.dat")
        InOut = 0
        Using New Answerer()
            Dim rd As New AnalDat6
            rd.Show()
            Assert.True(File.Exists(Path.Combine(dir, "frameVR.bak")))
            Assert.Equal(12, Norder)
            Assert.Equal(10, NvibTime)
            Fm = Path.Combine(dir, "copy.dat")
            InOut = 1
            ' Writing the data just read to copy.dat must reproduce frameVR.dat character for
            ' character.
            Dim wr As New AnalDat6
            wr.Show()
        End Using
        Assert.Equal(File.ReadAllText(Path.Combine(dir, "frameVR.dat")), File.ReadAllText(Path.Combine(dir, "copy.dat")))
    End Sub

    <Fact>
    Public Sub DataFileThatFailsToReadIsNotListed()
        Dim dir = Sample()
        Fm = Path.Combine(dir, "cut.dat")
        ' Twelve lines are too few for the reader, which refuses the file, keeps it out of UFileB
        ' and writes no Bars3VibRes.tmp.
        File.WriteAllLines(Fm, File.ReadAllLines(Path.Combine(dir, "frameVR.dat")).Take(12))
        InOut = 0
        Using ans As New Answerer()
            Dim rd As New AnalDat6
            rd.Show()
            Assert.Equal("ファイルエラー: 入力データファイルを読み込めません！", ans.Messages.Single())
        End Using
        Assert.NotEqual(Fm, UFileB(1))
        Assert.False(File.Exists(Path.Combine(dir, "Bars3VibRes.tmp")))
    End Sub

    <Fact>
    Public Sub MatrixDataWithoutStructureFileSaysSo()
        ' Sample clears Fstruct, so Bars3VRDat3 has no structure to work on and says so from Show.
        Sample()
        Using ans As New Answerer()
            Dim dat3 As New Bars3VRDat3
            dat3.Show()
            Assert.Equal("操作エラー: 構造デ－タファイルが読み込まれていません。", ans.Messages.Single())
        End Using
    End Sub

End Class
