<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class MenuTests

    <Fact>
    Public Sub MenuLoadsWithItsFiveMenus()
        Dim menu As New Bars3VRMenu
        menu.Show()
        Dim texts As New List(Of String)
        ' Only the top-level items are read, and Trim removes padding in their captions before the
        ' five are compared in order.
        For Each m As MenuItem In menu.Menu.MenuItems
            texts.Add(m.Text.Trim())
        Next
        menu.Close()
        Assert.Equal(New String() {"Bars3Dデータ", "データ", "計算", "後処理", "終了"}, texts.ToArray())
    End Sub

End Class
