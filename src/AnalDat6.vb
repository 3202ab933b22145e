''' <summary>
''' Form that chooses a data file, then reads it or writes it, according to InOut, and then closes
''' itself. The Load handler shows either the open dialog or the save dialog, using Fm as the
''' default name. A FileOk handler sets KfileOK, and only then does any file work go ahead. After a
''' successful read or write, the file name is recorded in the UFileB list and TmpFileOut is called.
''' DfileIn makes the optional backup, reads the file, and closes the form if the read fails.
''' </summary>
Public Class AnalDat6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the read step. On any exception it sets KfileOK to 0, shows the error message and
    ''' closes the form, so the caller can test KfileOK afterwards.
    ''' </summary>
    Private Sub DfileIn()
        Dim fmb As String = ""
        Dim k As Integer
        Dim e As Exception

        'データファイルを開く（入力型）
        If KdataBackup > 0 Then
            'データファイルのバックアップがある指定時
            'データファイルのバックアップファイルを作成する
            Call FileName(Fm, fmb)
            fmb = fmb + ".bak"
            If System.IO.File.Exists(fmb) = True Then
                ' File.Copy without the overwrite flag throws if the target already exists, so any
                ' old backup is deleted first.
                System.IO.File.Delete(fmb)
            End If
            ' The copy is taken before DfileInputU runs, so the backup holds the file as it was
            ' before this read.
            System.IO.File.Copy(Fm, fmb)
        End If
        k = 0
        Try
            DfileInputU(Fm)
            ' KdataChange is reset only when DfileInputU returns without throwing.
            KdataChange = 0
        Catch e
            k = -1
        End Try
        If k < 0 Then
            KfileOK = 0
            MsgBox("入力データファイルを読み込めません！", , "ファイルエラー")
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Cancelling the dialog never raises FileOk, so KfileOK keeps the 0 set in Load.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        'OKビットの設定
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        'OKビットの設定
        KfileOK = 1
    End Sub

    Private Sub AnalDat6_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sr As System.IO.StreamReader

        ' TmpFileIn is called only when Fm is empty, before Fm becomes the dialog's default name.
        If Fm = "" Then
            Call TmpFileIn()
        End If

        KfileOK = 0
        If InOut = 0 Then
            'データの入力
            'ファイルダイアログボックスを表示する
            '最初のファイル一覧はデータファイル（*.DAT）にする
            OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
            '「データファイル」が選択されているようにする
            OpenFileDialog1.FilterIndex = 2
            'デフォルトのファイル名を指定する
            OpenFileDialog1.FileName = Fm
            OpenFileDialog1.ShowDialog()
            If KfileOK > 0 Then
                Fm = OpenFileDialog1.FileName
                '存在するファイル名であるかのチェック
                Try
                    ' Opening and closing a reader only checks that the chosen file can be opened.
                    sr = New System.IO.StreamReader(Fm)
                    sr.Close()
                Catch
                    KfileOK = 0
                    MsgBox("指定されたデータファイルが開けません！", , "オープンエラー")
                    Me.Close()
                End Try
            End If
        Else
            'データの出力
            'ファイルダイアログボックスを表示する
            '最初のファイル一覧はデータファイル（*.DAT）にする
            SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
            '「データファイル」が選択されているようにする
            SaveFileDialog1.FilterIndex = 2
            'デフォルトのファイル名を指定する
            SaveFileDialog1.FileName = Fm
            '存在しないファイルの名前を指定する場合に確認メッセージを表示する
            SaveFileDialog1.CreatePrompt = True
            '存在するファイルの名前を指定したとき警告する
            SaveFileDialog1.OverwritePrompt = True
            'ダイアログを表示する
            SaveFileDialog1.ShowDialog()
            If KfileOK > 0 Then
                Fm = SaveFileDialog1.FileName
            End If
        End If
        'データファイルの入力／出力処理
        If KfileOK > 0 Then
            If InOut = 0 Then
                Call DfileIn()
                ' DfileIn clears KfileOK and closes the form when the read fails; the failed file
                ' is then kept out of the history and the temp file.
                If KfileOK = 0 Then Exit Sub

            Else
                'データファイルの出力
                Call DfileOutU(Fm)
                'データの変更OFF 
                KdataChange = 0
            End If
            'データファイルバックアップファイル名一覧の更新･記録
            'バックアップファイル以外のデータファイルを開くなどした場合
            'バックアップファイル名一覧を更新して記録する
            If Fm <> UFileB(1) Then
                ' The list is updated only when Fm differs from UFileB(1).
                UFileB(0) = Fm
                Call UFileAddB()
                KnewUFileB = 1
            End If
            'データファイルを閉じる
            'データファイル名を引き継がす
            Fy = ""
            Call TmpFileOut()
        End If
        ' The form closes on every path, including after a cancelled dialog.
        Me.Close()
    End Sub


End Class
