''' <summary>
''' Steps the user through a series of grid tables for a vibration analysis: first a read-only list
''' of material densities, then diagonal mass and damping matrix entries, damper data, the loaded
''' nodes with their direction flags, and finally the load values as either a time history or
''' frequency amplitudes and phases. KStage records which table is showing. Each *DatDisp routine
''' builds a DataTable from the shared arrays and binds it to DataGrid1 through Dtx, and the
''' matching *DatStore routine reads Dtx back into the arrays with Val. Button1 stores the current
''' table, advances KStage and shows the next table. PasteTreat writes clipboard text into the
''' arrays and first saves a copy of the grid in DataBuf, which CancelTreat restores. Arrays are
''' indexed from 1 while grid rows start at 0, except for the time-history rows.
''' </summary>
Public Class Bars3VRDat2

    ''' <summary>
    ''' Dtx starts as an empty table, so it is never Nothing before the load handler binds the first
    ''' real table.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Dtx = New DataTable()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加してください。
    End Sub

    ''' <summary>
    ''' Holds the grid cell strings that PasteTreat saves just before applying a paste, indexed
    ''' (column, row). Column 0 is never filled. CancelTreat reads it back.
    ''' </summary>
    Dim DataBuf(,) As String
    ''' <summary>
    ''' Row and column of the current cell when the paste began. The display routines scroll to this
    ''' position, and the paste and undo routines reselect the cell. Button1 resets both to 0.
    ''' </summary>
    Dim Inum, Jnum As Integer
    ''' <summary>
    ''' Set by any key or mouse-up in the grid and by the paste and undo buttons; Button1 writes the
    ''' grid back to the arrays only when this is nonzero.
    ''' </summary>
    Dim Kchange As Integer
    ''' <summary>
    ''' KStage values: 0 is the density list, 1 the matrix, 2 the dampers, 3 the loaded nodes, 4 the
    ''' load values and 5 leaves the form. KStageP records the stage at the last paste.
    ''' </summary>
    Dim KStage, KStageP As Integer
    ''' <summary>
    ''' Holds the table currently bound to DataGrid1. The store routines read their values from this
    ''' table, not from the grid cells.
    ''' </summary>
    Dim Dtx As DataTable
    '
    Private Sub ButtonDisp(ByVal kind As Integer)
        If kind >= 2 Then
            Button3.Visible = True
            Button3.Enabled = True
        Else
            Button3.Visible = False
            Button3.Enabled = False
        End If
        If kind = 0 Then
            Button4.Visible = False
            Button4.Enabled = False
            Button5.Visible = False
            Button5.Enabled = False
            Button6.Visible = False
            Button6.Enabled = False
        Else
            Button4.Visible = True
            Button4.Enabled = True
            Button5.Visible = True
            Button5.Enabled = True
            Button6.Visible = True
            Button6.Enabled = True
        End If
    End Sub
    '
    Private Sub CancelTreat()
        ' DataBuf has the shape of the table that was pasted into. Once the stage has changed, its
        ' columns would land in the wrong arrays, so the undo is refused.
        If KStage <> KStageP Then
            MsgBox("貼り付けたデータ種類が異なります！", , "操作エラー")
            Exit Sub
        End If
        Dim I, J, K As Integer
        Select Case KStage
            Case 1
                For I = 1 To Norder
                    J = I - 1
                    RMmatrix(I) = Val(DataBuf(2, J))
                    If KindVEqua = 1 And KindDamp = 1 Then Cmatrix(I) = Val(DataBuf(3, J))
                Next I
                MatDatDisp()
            Case 2
                For I = 1 To Ndamp
                    J = I - 1
                    For K = 1 To 6
                        Select Case K
                            Case 1
                                KPdamp(I, 1) = Val(DataBuf(1, J))
                            Case 2
                                KPdamp(I, 2) = Val(DataBuf(2, J))
                            Case Else
                                DataDamp(I, K - 2) = Val(DataBuf(K, J))
                        End Select
                    Next K
                Next I
                DampDatDisp()
            Case 3
                For I = 1 To NPvib
                    J = I - 1
                    KPvib(I) = Val(DataBuf(1, J))
                    For K = 1 To Ndim
                        JLoadVib(I, K) = Val(DataBuf(K + 1, J))
                    Next K
                Next I
                PvibDatDisp()
            Case 4
                If KAnal = 0 Then
                    For I = 0 To NvibTime
                        For K = 1 To NLvib
                            FLvibTime(I, K) = Val(DataBuf(K, I))
                        Next K
                    Next I
                    FvibDatDisp()
                Else
                    For I = 1 To NLvib
                        DataFreq(I, 1) = Val(DataBuf(1, I - 1))
                        DataFreq(I, 2) = Val(DataBuf(2, I - 1))
                    Next I
                    FvibDatDisp2()
                End If
        End Select
        ' Puts the cursor back on the cell where the paste started.
        DataGrid1.CurrentCell = DataGrid1(Jnum, Inum)
    End Sub
    ''' <summary>
    ''' Builds seven columns: No., two node numbers, X, Y and Z, and the coefficient. Grid columns 1
    ''' and 2 are KPdamp(I,1..2). Grid column K of 3 or more is DataDamp(I,K-2), so column 6 is
    ''' DataDamp(I,4).
    ''' </summary>
    Private Sub DampDatDisp()
        Dim Dta As New DataTable
        Dim dr As DataRow
        '
        Label1.Text = "ダンパーデータの入力"
        Label2.Text = "第２節点が外部の場合は節点番号2は0とし、座標を入力する。"
        ButtonDisp(1)
        Dta.MinimumCapacity = Ndamp
        Dta.Columns.Add("No.", Type.GetType("System.String"))
        Dta.Columns.Add("節点番号1", Type.GetType("System.String"))
        Dta.Columns.Add("節点番号2", Type.GetType("System.String"))
        Dta.Columns.Add("Ｘ座標", Type.GetType("System.String"))
        Dta.Columns.Add("Ｙ座標", Type.GetType("System.String"))
        Dta.Columns.Add("Ｚ座標", Type.GetType("System.String"))
        Dta.Columns.Add("減衰係数", Type.GetType("System.String"))
        For I As Integer = 1 To Ndamp
            dr = Dta.NewRow()
            ' Str adds a leading space to non-negative numbers. Val ignores it when the value is
            ' stored back.
            dr(0) = Str(I)
            dr(1) = Str(KPdamp(I, 1))
            dr(2) = Str(KPdamp(I, 2))
            dr(3) = Str(DataDamp(I, 1))
            dr(4) = Str(DataDamp(I, 2))
            dr(5) = Str(DataDamp(I, 3))
            dr(6) = Str(DataDamp(I, 4))
            Dta.Rows.Add(dr)
        Next I
        '
        Dtx.Columns.Clear()
        Dtx = Dta
        DataGrid1.DataSource = Dtx
        ' Scrolls back to the saved position, which is 0,0 after Button1 or Button3.
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Reverses DampDatDisp, reading row I-1 into element I. Val turns a blank or non-numeric cell
    ''' into 0.
    ''' </summary>
    Private Sub DampDatStore()
        Dim s As String
        For I As Integer = 1 To Ndamp
            Dim J As Integer = I - 1
            For K As Integer = 1 To 6
                s = CType(Dtx.Rows(J).Item(K), String)
                Select Case K
                    Case 1
                        KPdamp(I, 1) = Val(s)
                    Case 2
                        KPdamp(I, 2) = Val(s)
                    Case Else
                        DataDamp(I, K - 2) = Val(s)
                End Select
            Next K
        Next I
    End Sub
    '
    Private Sub FvibDatDisp()
        Dim Dta As New DataTable
        Dim dr As DataRow
        Dim As1 As String
        Dim As2 As String
        Dim IP As Integer, ID As Integer
        Dim I As Integer, K As Integer
        '
        As1 = ""
        Label1.Text = "振動外力データの入力"
        Label2.Text = ""
        Button1.Text = "設定"
        ButtonDisp(1)
        Dta.MinimumCapacity = NvibTime + 1
        Dta.Columns.Add("時間No.", Type.GetType("System.String"))
        For I = 1 To NPvib
            IP = KPvib(I)
            For K = 1 To Ndim
                ID = JLoadVib(I, K)
                ' A flag of 0 adds no column, so the column count equals the number of positive
                ' flags.
                If ID > 0 Then
                    Select Case K
                        Case 1
                            As1 = "u"
                        Case 2
                            As1 = "v"
                        Case 3
                            As1 = "w"
                        Case 4
                            As1 = "θx"
                        Case 5
                            As1 = "θy"
                        Case 6
                            As1 = "θz"
                    End Select
                    ' LTrim removes the leading space that Str adds, so the label reads "u12", not
                    ' "u 12".
                    As2 = As1 & LTrim(Str(IP))
                    Dta.Columns.Add(As2, Type.GetType("System.String"))
                End If
            Next K
        Next I
        '
        For I = 0 To NvibTime
            dr = Dta.NewRow()
            dr(0) = Str(I)
            For K = 1 To NLvib
                dr(K) = Str(FLvibTime(I, K))
            Next K
            Dta.Rows.Add(dr)
        Next I
        '
        Dtx.Columns.Clear()
        Dtx = Dta
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Adds one row per flagged direction, with amplitude A and phase B. KistX counts flagged
    ''' directions in node-then-direction order, so row n pairs with DataFreq(n,·). This is the same
    ''' order as the time-history columns.
    ''' </summary>
    Private Sub FvibDatDisp2()
        Dim Dta As New DataTable
        Dim dr As DataRow
        Dim As1 As String
        Dim As2 As String
        Dim IP As Integer, ID As Integer
        Dim I As Integer, K As Integer
        '
        As1 = ""
        Label1.Text = "振動外力（周波数）データの入力"
        Label2.Text = "周波数外力Asin(ωt+B)のAとBを入力"
        Button1.Text = "設定"
        ButtonDisp(1)
        Dta.MinimumCapacity = NvibTime + 1
        Dta.Columns.Add("変位名称", Type.GetType("System.String"))
        Dta.Columns.Add("振幅A", Type.GetType("System.String"))
        Dta.Columns.Add("位相B(°)", Type.GetType("System.String"))
        Dim KistX As Integer = 0
        For I = 1 To NPvib
            IP = KPvib(I)
            For K = 1 To Ndim
                ID = JLoadVib(I, K)
                If ID > 0 Then
                    KistX = KistX + 1
                    Select Case K
                        Case 1
                            As1 = "u"
                        Case 2
                            As1 = "v"
                        Case 3
                            As1 = "w"
                        Case 4
                            As1 = "θx"
                        Case 5
                            As1 = "θy"
                        Case 6
                            As1 = "θz"
                    End Select
                    As2 = As1 & LTrim(Str(IP))
                    dr = Dta.NewRow()
                    dr(0) = As2
                    dr(1) = Str((DataFreq(KistX, 1)))
                    dr(2) = Str((DataFreq(KistX, 2)))
                    Dta.Rows.Add(dr)
                End If
            Next K
        Next I
        '
        Dtx.Columns.Clear()
        Dtx = Dta
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Both the grid rows and FLvibTime rows start at time step 0, so there is no offset. Grid
    ''' column K is load K.
    ''' </summary>
    Private Sub FvibDatStore()
        For I As Integer = 0 To NvibTime
            For K As Integer = 1 To NLvib
                FLvibTime(I, K) = Val(Dtx.Rows(I).Item(K))
            Next K
        Next I

    End Sub
    ''' <summary>
    ''' Grid row I-1 goes to DataFreq(I). Column 0 is only the direction label and is not read.
    ''' </summary>
    Private Sub FvibDatStore2()
        Dim I As Integer
        '
        For I = 1 To NLvib
            DataFreq(I, 1) = Val(Dtx.Rows(I - 1).Item(1))
            DataFreq(I, 2) = Val(Dtx.Rows(I - 1).Item(2))
        Next I

    End Sub
    '
    Private Sub MatDatDisp()
        Dim Dta As New DataTable
        Dim dr As DataRow
        Dim As1 As String
        Dim I As Integer
        '
        Label1.Text = "行列データの入力"
        If KindVEqua = 1 And KindDamp = 1 Then
            As1 = "各行列の対角要素を入力してください。"
            Label2.Text = As1 + "     Ｍ：質量、  Ｃ：減衰"
        Else
            As1 = "行列の対角要素を入力してください。"
            Label2.Text = As1 + "     Ｍ：質量"
        End If
        Button1.Text = "設定"
        If KindVEqua = 1 And KindDamp = 1 Then
            ButtonDisp(2)
        Else
            ButtonDisp(1)
        End If
        '
        Dta.MinimumCapacity = Norder
        Dta.Columns.Add("行番号", Type.GetType("System.String"))
        Dta.Columns.Add("変位名称", Type.GetType("System.String"))
        Dta.Columns.Add("Ｍ行列要素", Type.GetType("System.String"))
        If KindVEqua = 1 And KindDamp = 1 Then
            Dta.Columns.Add("Ｃ行列要素", Type.GetType("System.String"))
        End If
        For I = 1 To Norder
            dr = Dta.NewRow()
            dr(0) = Str(I)
            Select Case KdispMatR(I)
                Case 1
                    As1 = "ｕ"
                Case 2
                    As1 = "ｖ"
                Case 3
                    As1 = "w"
                Case 4
                    As1 = "θx"
                Case 5
                    As1 = "θy"
                Case 6
                    As1 = "θz"
            End Select
            dr(1) = As1 + LTrim(Str(NodeMatR(I)))
            dr(2) = Str(RMmatrix(I))
            If KindVEqua = 1 And KindDamp = 1 Then dr(3) = Str(Cmatrix(I))
            Dta.Rows.Add(dr)
        Next I
        '
        Dtx.Columns.Clear()
        Dtx = Dta
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    ''' <summary>
    ''' Reads only columns 2 and 3. Edits to the number or name columns are discarded.
    ''' </summary>
    Private Sub MatDatStore()
        Dim I, J As Integer
        For I = 1 To Norder
            J = I - 1
            RMmatrix(I) = Val(Dtx.Rows(J).Item(2))
            If KindVEqua = 1 And KindDamp = 1 Then
                Cmatrix(I) = Val(Dtx.Rows(J).Item(3))
            End If
        Next I
    End Sub
    '
    Private Sub PasteTreat()
        Dim I, II, J, K, Kend As Integer
        Dim JJ As Integer, Ibk As Integer, Jbk As Integer, Irow As Integer
        Dim KK As Integer
        Dim sepA() As Char = {ControlChars.Cr}
        Dim sepB() As Char = {ControlChars.Tab, ","}
        Dim AAA() As String
        Dim BB() As String
        Dim AXX As String
        '
        If Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) = False Then
            MsgBox("クリップボードのデータ形式が違います！", , "データエラー")
            Exit Sub
        End If
        '
        AXX = Clipboard.GetText()
        '
        AAA = AXX.Replace(ControlChars.Lf, "").Split(sepA)
        '
        Kend = AAA.Length '取得データの行数
        ' Text that ends with a line break leaves an empty last element. For example,
        ' "1\t2\r\n3\t4\r\n" becomes "1\t2", "3\t4" and "". Dropping it gives Kend = 2.
        If AAA(Kend - 1) = "" Then Kend = Kend - 1
        JJ = DataGrid1.CurrentCell.ColumnIndex
        KK = DataGrid1.CurrentCell.RowIndex
        Inum = KK
        Jnum = JJ
        ' Lets CancelTreat confirm that it is still on the table the paste was made into.
        KStageP = KStage
        '
        Select Case KStage
            Case 1
                MatDatStore()
                I = Norder - 1
                If KindVEqua = 1 And KindDamp = 1 Then
                    J = 3
                Else
                    J = 2
                End If
            Case 2
                DampDatStore()
                I = Ndamp - 1
                J = 6
            Case 3
                PvibDatStore()
                ' A table with no direction flag yet steps KStage back for the Next button; the
                ' paste itself stays on this table.
                KStage = KStageP
                I = NPvib - 1
                J = Ndim + 1
            Case 4
                If KAnal = 0 Then
                    FvibDatStore()
                    ' Time-history rows include step 0, so the last row index is NvibTime itself.
                    I = NvibTime
                    J = NLvib
                Else
                    FvibDatStore2()
                    I = NLvib - 1
                    J = 2
                End If
        End Select
        ReDim DataBuf(J, I)
        '
        For K = 0 To I
            For II = 1 To J
                ' The cells are read as the strings shown in the grid, so undo restores exactly
                ' what was displayed.
                DataBuf(II, K) = CType(DataGrid1.Item(II, K).Value, String)
            Next II
        Next K
        '
        Select Case KStage
            Case 1
                For K = 0 To Kend - 1
                    Ibk = KK + K
                    If Ibk > I Then Exit For
                    Irow = Ibk + 1
                    BB = AAA(K).Split(sepB)
                    For II = 0 To BB.Length - 1
                        Jbk = JJ + II
                        ' Columns 0 and 1 hold the number and the name, which are labels.
                        If Jbk <= J And Jbk > 1 Then
                            Select Case Jbk
                                Case 2
                                    RMmatrix(Irow) = Val(BB(II))
                                Case 3
                                    Cmatrix(Irow) = Val(BB(II))
                            End Select
                        End If
                    Next II

                Next K
                MatDatDisp()
            Case 2
                For K = 0 To Kend - 1
                    Ibk = KK + K
                    If Ibk > I Then Exit For
                    Irow = Ibk + 1
                    BB = AAA(K).Split(sepB)
                    For II = 0 To BB.Length - 1
                        Jbk = JJ + II
                        ' Only the No. column is excluded. Columns 1 and 2 are node numbers and
                        ' columns 3 to 6 are DataDamp(Irow,1..4).
                        If Jbk <= J And Jbk > 0 Then
                            Select Case Jbk
                                Case 1
                                    KPdamp(Irow, 1) = Val(BB(II))
                                Case 2
                                    KPdamp(Irow, 2) = Val(BB(II))
                                Case Else
                                    DataDamp(Irow, Jbk - 2) = Val(BB(II))
                            End Select
                        End If
                    Next II
                Next K
                DampDatDisp()
            Case 3
                For K = 0 To Kend - 1
                    Ibk = KK + K
                    If Ibk > I Then Exit For
                    Irow = Ibk + 1
                    BB = AAA(K).Split(sepB)
                    For II = 0 To BB.Length - 1
                        Jbk = JJ + II
                        ' Column 1 is the node number. Column K+1 is the flag for direction K.
                        If Jbk <= J And Jbk > 0 Then
                            If Jbk = 1 Then
                                KPvib(Irow) = Val(BB(II))
                            Else
                                JLoadVib(Irow, Jbk - 1) = Val(BB(II))
                            End If
                        End If
                    Next II
                Next K
                PvibDatDisp()
            Case 4
                If KAnal = 0 Then
                    For K = 0 To Kend - 1
                        Ibk = KK + K
                        If Ibk > I Then Exit For
                        BB = AAA(K).Split(sepB)
                        For II = 0 To BB.Length - 1
                            Jbk = JJ + II
                            If Jbk <= J And Jbk > 0 Then
                                ' No +1 offset is needed: FLvibTime row 0 is step 0, and grid
                                ' column Jbk is load Jbk.
                                FLvibTime(Ibk, Jbk) = Val(BB(II))
                            End If
                        Next II
                    Next K
                    FvibDatDisp()
                Else
                    For K = 0 To Kend - 1
                        Ibk = KK + K
                        If Ibk > I Then Exit For
                        Irow = Ibk + 1
                        BB = AAA(K).Split(sepB)
                        For II = 0 To BB.Length - 1
                            Jbk = JJ + II
                            If Jbk <= J And Jbk > 0 Then
                                ' Column 1 is the amplitude and column 2 the phase. The label
                                ' column 0 is skipped.
                                DataFreq(Irow, Jbk) = Val(BB(II))
                            End If
                        Next II
                    Next K
                    FvibDatDisp2()
                End If
        End Select
        DataGrid1.CurrentCell = DataGrid1(Jnum, Inum)
    End Sub
    '
    Private Sub PvibDatDisp()
        Dim Dta As New DataTable
        Dim dr As DataRow
        Dim As1 As String
        Dim I, K As Integer
        '
        As1 = ""
        Label1.Text = "振動外力節点データの入力"
        Label2.Text = "［有無］0:なし、1:有り"
        Button1.Text = "設定"
        ButtonDisp(1)
        Dta.MinimumCapacity = NPvib
        Dta.Columns.Add("No.", Type.GetType("System.String"))
        Dta.Columns.Add("節点番号", Type.GetType("System.String"))
        For K = 1 To Ndim

            Select Case K
                Case 1
                    As1 = "X方向有無"
                Case 2
                    As1 = "Y方向有無"
                Case 3
                    As1 = "Z方向有無"
                Case 4
                    As1 = "θx方向有無"
                Case 5
                    As1 = "θy方向有無"
                Case 6
                    As1 = "θz方向有無"
            End Select
            Dta.Columns.Add(As1, Type.GetType("System.String"))
        Next
        For I = 1 To NPvib
            dr = Dta.NewRow()
            dr(0) = Str(I)
            dr(1) = Str(KPvib(I))
            For K = 1 To Ndim
                dr(K + 1) = Str(JLoadVib(I, K))
            Next K
            Dta.Rows.Add(dr)
        Next I
        '
        Dtx.Columns.Clear()
        Dtx = Dta
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Reads node numbers and flags and counts the positive flags as ItemCount, which becomes
    ''' NLvib, the number of load columns or rows. If there are fewer, NLvib shrinks and the later
    ''' loops use fewer entries. If there are more, the load arrays grow.
    ''' </summary>
    Private Sub PvibDatStore()
        Dim ItemCount As Integer = 0
        Dim I, K As Integer, J, JC As Integer
        '
        For I = 1 To NPvib
            J = I - 1
            KPvib(I) = Val(Dtx.Rows(J).Item(1))
            For K = 1 To Ndim
                JC = Val(Dtx.Rows(J).Item(K + 1))
                JLoadVib(I, K) = JC
                If JC > 0 Then ItemCount = ItemCount + 1
            Next K
        Next I
        '
        If ItemCount = 0 Then
            MsgBox("振動外力方向が１つも有りに設定されていません！", , "入力エラー")
            ' Button1 adds 1 right after this returns, so stepping back keeps the user on this
            ' table.
            KStage = KStage - 1
            PvibDatDisp()
            Exit Sub
        End If
        '
        If ItemCount < NLvib Then
            NLvib = ItemCount
            Exit Sub
        End If
        If ItemCount > NLvib Then
            '強制的には旧呈して別処理を行う
            If KAnal = 0 Then
                ' ReDim discards contents, so the old values are copied into TF and then back.
                ' With NLvib = 2 and ItemCount = 3, the new column 3 starts at 0 for every step.
                Dim TF(,) As Single
                ReDim TF(NvibTime, NLvib)
                For I = 0 To NvibTime
                    For K = 1 To NLvib
                        TF(I, K) = FLvibTime(I, K)
                    Next K
                Next I
                ReDim FLvibTime(NvibTime, ItemCount)
                For I = 0 To NvibTime
                    For K = 1 To NLvib
                        FLvibTime(I, K) = TF(I, K)
                    Next K
                Next I
            Else
                Dim TF(,) As Single
                ReDim TF(NLvib, 2)
                For I = 0 To NLvib
                    For K = 1 To 2
                        TF(I, K) = DataFreq(I, K)
                    Next K
                Next I
                ' Same approach for the frequency data: rows 1 to NLvib keep their A and B, and
                ' the added rows start at 0.
                ReDim DataFreq(ItemCount, 2)
                For I = 1 To NLvib
                    For K = 1 To 2
                        DataFreq(I, K) = TF(I, K)
                    Next K
                Next I
            End If
            NLvib = ItemCount
            Exit Sub
        End If
    End Sub
    '
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Kchange > 0 Then
            Select Case KStage
                Case 1
                    MatDatStore()
                Case 2
                    DampDatStore()
                Case 3
                    PvibDatStore()
                Case 4
                    If KAnal = 0 Then
                        FvibDatStore()
                    Else
                        FvibDatStore2()
                    End If
            End Select
        End If
        KStage = KStage + 1
        ' Damper data is skipped when KindVEqua is 0 or there are no dampers. For example, with
        ' Ndamp = 0 the stage goes from 1 straight to 3.
        If KStage = 2 AndAlso (KindVEqua = 0 Or Ndamp = 0) Then KStage = 3
        Inum = 0
        Jnum = 0
        Kchange = 0
        Select Case KStage
            Case 1
                MatDatDisp()
            Case 2
                DampDatDisp()
            Case 3
                PvibDatDisp()
            Case 4
                If KAnal = 0 Then
                    FvibDatDisp()
                Else
                    FvibDatDisp2()
                End If
            Case 5
                ' After the load values, control returns to Bars3VRDat1.
                Dim form As Bars3VRDat1 = New Bars3VRDat1()
                form.Show()
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Returns to Bars3VRDat1 without storing the table currently shown.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim form As Bars3VRDat1 = New Bars3VRDat1()
        form.Show()
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Stores the grid first, so M values typed before the bulk entry are kept.
        MatDatStore()
        Dim As1 As String, Cnam As String, AVal As String, Cval As Single
        As1 = "一括設定のＣ行列値を入力してください。"
        Cnam = "Ｃ行列値入力"
        Try
            AVal = InputBox(As1, Cnam)
            ' An empty reply, whether from Cancel or a blank entry, leaves C unchanged. A
            ' non-numeric reply gives 0 through Val.
            If AVal = "" Then Exit Sub
            Cval = Val(AVal)
        Catch
            Exit Sub
        End Try
        '
        For I As Integer = 1 To Norder
            Cmatrix(I) = Cval
        Next I
        ' Marks the data as changed, as the grid handlers do, so Next stores the rebuilt table.
        KdataChange = 1
        Kchange = 1
        Inum = 0
        Jnum = 0
        MatDatDisp()
    End Sub

    ''' <summary>
    ''' Stage 0 shows the densities for reference only. ButtonDisp(0) hides the edit buttons, and
    ''' Button1 has nothing to store for this stage.
    ''' </summary>
    Private Sub Bars3VRDat2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Dta As New DataTable
        Dim dr As DataRow
        '
        KStage = 0
        Label1.Text = "密度データの一覧"
        Label2.Text = "本データは表示のみで、変更できません。"
        Button1.Text = "次へ"
        ButtonDisp(0)
        Dta.MinimumCapacity = Nmat
        Dta.Columns.Add("材料番号", Type.GetType("System.String"))
        Dta.Columns.Add("密度", Type.GetType("System.String"))
        For I As Integer = 1 To Nmat
            dr = Dta.NewRow()
            dr(0) = Str(I)
            dr(1) = Str(RouMat(I))
            Dta.Rows.Add(dr)
        Next I
        '
        Dtx = Dta
        DataGrid1.DataSource = Dtx
        '
    End Sub

    Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
        ' Ctrl+V goes to PasteTreat. Any key, including navigation keys, also marks the table as
        ' changed.
        If (e.Modifiers And Keys.Control) = Keys.Control AndAlso e.KeyCode = Keys.V Then
            PasteTreat()
        End If
        KdataChange = 1
        Kchange = 1
    End Sub

    ''' <summary>
    ''' Any mouse-up marks the table as changed, so Next stores it even if nothing was edited.
    ''' </summary>
    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Copies the selected cells as text with tab-separated columns and line-separated rows,
        ' which PasteTreat can read back.
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        PasteTreat()
        ' As with Ctrl+V, the pasted table is stored again when Next is pressed.
        KdataChange = 1
        Kchange = 1
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' CancelTreat already rebuilds the grid. The flags make Next store the restored values.
        CancelTreat()
        KdataChange = 1
        Kchange = 1
    End Sub

End Class
