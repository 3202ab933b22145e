' Lets the user choose which nodes to graph, then writes one displacement component of those nodes
' over time or angle to the graph file Fgraph. On load, the node list in KPgraph is shown in an
' editable grid through the form-level table Dtx. The OK button reads the edits back into KPgraph
' and checks them, and only then runs GDataMake2U, which reads the result file Fy block by block
' into Fgraph. The back button returns to Bars3VRPos7 without writing anything.
Imports System.IO
Public Class Bars3VRPos8
    ''' <summary>
    ''' Kept at form level so Button1_Click can read the grid's edited rows back; row I-1 holds the
    ''' node for KPgraph(I).
    ''' </summary>
    Dim Dtx As New DataTable

    '***************************************************************************
    ' データグラフ設定		                                           Bars3VRPos8
    ' GDataMake2の後半部分
    '***************************************************************************
    Private Sub Bars3VRPos8_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Dt As New DataTable
        Dim Dr As DataRow
        Dim I As Integer

        ProgressBar1.Visible = False

        Dt.MinimumCapacity = NPgraph
        Dt.Columns.Add("No.", GetType(String))
        Dt.Columns.Add("節点番号", GetType(String))

        For I = 1 To NPgraph
            Dr = Dt.NewRow
            Dr.Item(0) = Str(I)
            ' Str puts a leading space before non-negative numbers; Val reads it back without
            ' trouble in Button1_Click.
            Dr.Item(1) = Str(KPgraph(I))
            Dt.Rows.Add(Dr)
        Next I

        Dtx = Dt
        DataGrid1.DataSource = Dtx

    End Sub

    '***************************************************************************
    ' データグラフ設定		                                           Bars3VRPos8
    ' GDataMake2Uの後半部分
    '***************************************************************************
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim I, J As Integer

        For I = 1 To NPgraph
            ' Val turns blank or non-numeric text into 0, which the range check below rejects.
            KPgraph(I) = Val(Dtx.Rows(I - 1).Item(1))
            If KPgraph(I) < 1 Or KPgraph(I) > Npoint Then
                MsgBox("節点番号が間違っています！", MsgBoxStyle.ApplicationModal, "入力エラー")
                Exit Sub
            End If
        Next I
        ' Compares every node with each later one; on the first repeat nothing is written and the
        ' form stays open.
        For I = 1 To NPgraph - 1
            For J = I + 1 To NPgraph
                If KPgraph(J) = KPgraph(I) Then
                    MsgBox("節点番号が重複しています！", MsgBoxStyle.ApplicationModal, "入力エラー")
                    Exit Sub
                End If
            Next J
        Next I

        ' Runs only after both checks pass, and the form closes once the file is written.
        GDataMake2U()
        MsgBox("グラフデータをファイル出力しました。", MsgBoxStyle.ApplicationModal, "計算終了")
        Me.Close()

    End Sub

    '***************************************************************************
    ' データグラフ設定		                                           Bars3VRPos8
    ' Button2 Click  ＜戻る＞
    '***************************************************************************
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim Form7 As New Bars3VRPos7()

        ' Opens a new previous-step form and closes this one without writing the graph file.
        Form7.Show()
        Me.Close()

    End Sub

    '***************************************************************************
    ' データグラフ設定		                                           Bars3VRPos8
    ' GDataMake2Uの前半部分
    '***************************************************************************
    Private Sub GDataMake2U()

        Dim I, J, KK, N, N2, N3, NX, Nloop, NT_Now As Integer, TimeX As Single
        ' X7 takes a node's components at indices 1 to NX, with index 0 unused; Y7 keeps the
        ' chosen component for every node, and Y8 keeps it only for the graphed ones.
        Dim Cval(NPgraph) As String, X7(6), Y7(Npoint), Y8(NPgraph) As Single
        Dim St As String, Stc() As String
        Dim Fgr As StreamReader
        Dim Fct As StreamWriter

        ProgressBar1.Visible = True

        Fgr = New StreamReader(Fy)

        Fct = New StreamWriter(Fgraph)

        St = "＜＜部材３Ｄ振動応答解析結果のグラフデータ２＞＞"
        Fct.WriteLine(St)

        Fct.WriteLine(Title)

        St = "［入力データファイル］," & Fm
        Fct.WriteLine(St)

        St = "［解析結果ファイル］," & Fy
        Fct.WriteLine(St)

        St = "節点の数," & Str(NPgraph)
        Fct.WriteLine(St)

        ' N is the position of the component picked from each node row: first for δX, second for
        ' δY, third for δZ.
        Select Case KvalueG
            Case 1
                St = "δX" : N = 1
            Case 2
                St = "δY" : N = 2
            Case 3
                St = "δZ" : N = 3
        End Select

        St = "対象変数," & St
        Fct.WriteLine(St)

        If KAnal = 0 Then
            Cval(0) = "時間"
            ' For example, TimeMax 10, DTime 0.01 and Nstep 10 give 100 + 1 = 101 output
            ' blocks. The count is rounded up, with 0.001 against float error, since the last
            ' step is written even off the Nstep grid. It is used only to scale the progress bar.
            Nloop = -Int(-TimeMax / DTime / Nstep + 0.001) + 1
        Else
            Cval(0) = "角度"
            Nloop = NdivCyc + 1
        End If
        For I = 1 To NPgraph
            ' LTrim drops the leading space that Str adds, so node 12 gives 節点12.
            Cval(I) = "節点" & LTrim(Str(KPgraph(I)))
        Next I

        St = Cval(0)
        For I = 1 To NPgraph
            St = St & "、" & Cval(I)
        Next I
        Fct.WriteLine(St)

        KK = 0 : N2 = 0
        ' Each pass handles one time or angle block: it finds the block header, reads the
        ' displacement rows and writes one output line. Lines that are not a block header are
        ' skipped by Continue Do, and KK marks the end of the file.
        Do
            If Fgr.Peek = -1 Then
                KK = 1
            Else
                St = Fgr.ReadLine
                Stc = St.Split(",")
                If KAnal = 0 Then
                    If Stc(0) = "＜時間メッシュ番号、時間＞" Then
                        NT_Now = CInt(Stc(1))
                        TimeNew = Stc(2)
                    Else
                        Continue Do
                    End If
                Else
                    If Stc(0) = "＜周期内メッシュ番号、角度、周期内時間＞" Then
                        NT_Now = CInt(Stc(1))
                        AngleN = Stc(2)
                        TimeNew = Stc(3)
                    Else
                        Continue Do
                    End If
                End If
            End If
            If KK = 1 Then
                Exit Do
            End If
            ' Skip to the displacement marker. The line right after it is also skipped before the
            ' node rows start. A file cut off inside a block ends the reading there, as the end of
            ' file does.
            Do
                St = Fgr.ReadLine
            Loop Until St = "＜変位データ＞" Or St Is Nothing
            If St Is Nothing Then Exit Do
            St = Fgr.ReadLine
            ' Reads exactly Npoint rows in node order, so node J's value lands in Y7(J) and
            ' KPgraph can index Y7 directly.
            For J = 1 To Npoint
                If Ntype < 3 Then
                    NX = Ndim
                Else
                    NX = NvarPD(J)
                End If
                St = Fgr.ReadLine
                Stc = St.Split(",")
                ' Row layout is time, node number, then NX components. For example, with N = 2 the
                ' row 0.5,3,a,b,c sets X7(1)=a and X7(2)=b, so Y7(J)=b.
                TimeX = Stc(0)
                N3 = CInt(Stc(1))
                For I = 1 To NX
                    X7(I) = Stc(I + 1)
                Next I
                Y7(J) = X7(N)
            Next J

            If KAnal = 0 Then
                ' Fields are joined by a comma and two spaces, and Str keeps its leading space.
                St = Str(TimeNew)
            Else
                St = Str(AngleN)
            End If
            For I = 1 To NPgraph
                Y8(I) = Y7(KPgraph(I))
                St = St & ",  " & Str(Y8(I))
            Next I
            Fct.WriteLine(St)

            N2 = N2 + 1
            ' Reaches 100 when N2 equals Nloop; for example, 50 of 101 blocks gives 49.5, which is
            ' stored as a whole number.
            ProgressBar1.Value = 100 * N2 / Nloop
            Application.DoEvents()
        Loop

        Fgr.Close()

        ' END marks the end of the graph data after the last block.
        Fct.WriteLine("END")

        Fct.Close()

    End Sub

End Class
