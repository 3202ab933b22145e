' Loads a structural data file picked in an open dialog when the form loads, then closes the form.
' The dialog's FileOk handler sets KfileOK, which gates a test open and then the read by
' Dfile2InputU. After a successful read, a new name enters the UFileA history, Tmp.txt is
' rewritten and RouMat is sized from Nmat.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class AnalVDat6a
    ''' <summary>
    ''' Stays 0 unless the user confirms a file, so cancelling the dialog skips all loading.
    ''' </summary>
    Private KfileOK As Integer
    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1 '1:ﾌｧｲﾙ名あり
    End Sub
    Private Sub AnalVDat6a_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Fstruct = "" Then Call TmpFileIn() 'Tmp.Txtの更新2004/03/11
        KfileOK = 0
        With OpenFileDialog1
            .Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
            .FilterIndex = 2 'データファイル(*.dat)を初期表示する
            .FileName = Fstruct 'デフォルトファイル名の指定
            .ShowDialog()
            Fstruct = .FileName
        End With 'OpenFileDialog1
        If KfileOK > 0 Then 'ﾌｧｲﾙの存在チェック
            Try
                Dim SR As New System.IO.StreamReader(Fstruct)
                SR.Close()
            Catch
                ' Resetting is needed because Me.Close does not leave this method, and only this
                ' flag skips the read below.
                KfileOK = 0
                VB.MsgBox("指定されたデータファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
                Me.Close()
            End Try
        End If
        Dim FNo As Integer
        Dim KP As Integer
        If KfileOK > 0 Then
            KP = 0
            Try
                Call Dfile2InputU(Fstruct) '構造解析するデータファイルの読込2006/03/08
            Catch exc As Exception
                KP = -1
                FileClose(FNo)
            End Try
            If KP < 0 Then
                Call VB.MsgBox("構造データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
                Me.Close()
                Exit Sub
            End If
            If Fstruct <> UFileA(1) Then
                UFileA(0) = Fstruct
                Call UFileAddA() 'ｵｰﾌﾟﾝﾌｧｲﾙのヒストリを作る
                KnewUFileA = 1
            End If
            Call TmpFileOut() 'Tmp.txtの更新2004/03/11
            ReDim RouMat(Nmat)
        End If
        ' Reached on success and on cancel alike, so the form never stays open.
        Me.Close()
    End Sub
End Class
