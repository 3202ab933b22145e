''' <summary>
''' 作画ビューの「説明」ボタンで開く、マウス操作の説明ウインドウ。
''' </summary>
Public Class MouseShift

    ''' <summary>
    ''' Closing is this window's only action, and it holds no state.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
