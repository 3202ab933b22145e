Imports System.IO

''' <summary>The structure-file and data-file jobs of the Bars3Dデータ and データ menus.</summary>
Public Class DataJobTests

    ''' <summary>構造ファイル読み込み, as the menu opens it with the structure file in its dialog.</summary>
    Private Function ReadStructure() As String
        Dim dir = Sample()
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
        Assert.Equal(Path.Combine(dir, "frame.txt"), UFileA(1))
        Assert.Equal(UFileA(1), File.ReadAllLines(Path.Combine(dir, "Bars3VRUFileA.tmp"))(0))
    End Sub

    <Fact>
    Public Sub MatrixDataIsComputedAndSavedAsStructureNameVR()
        Dim dir = ReadStructure()
        Using ans As New Answerer(DialogResult.Yes, DialogResult.Yes)
            Dim dat3 As New Bars3VRDat3
            dat3.Show()
            dat3.DataGrid1.Rows(0).Cells(1).Value = "7.85"
            dat3.Button1.PerformClick()
        End Using
        Assert.Equal(12, Norder)
        Assert.Equal(2, NodeMatR(1))
        Assert.Equal(3, NodeMatR(12))
        Assert.Equal(0.2041F, RMmatrix(2), 4)
        Dim saved = Path.Combine(dir, "frameVR.dat")
        Assert.Equal(saved, Fm)
        Assert.Equal("行列の次数, 12", LineOf(saved, "行列の次数"))
        Assert.Equal(" 2,   .2041", LineOf(saved, " 2,"))
    End Sub

End Class
