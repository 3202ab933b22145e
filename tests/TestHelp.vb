Imports System.IO
Imports System.Reflection

''' <summary>
''' Shared test setup: a fresh copy of the sample model, and a timer that closes the program's
''' message boxes (recording them) and accepts any file dialog with the name the program put in
''' it, so that no test waits on one.
''' </summary>
Public Module TestHelp

    ''' <summary>Copies tests/data into a new folder, points the data files at its structure file and
    ''' keeps the program's settings files there.</summary>
    Public Function Sample() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "b3vr" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each f In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            Dim t As String = File.ReadAllText(f).Replace(",frame.txt", "," & Path.Combine(dir, "frame.txt"))
            File.WriteAllText(Path.Combine(dir, Path.GetFileName(f)), t)
        Next
        DirOpen = dir
        Fm = "" : Fy = "" : Fstruct = "" : Fgraph = ""
        KdataChange = 0 : KindBatch = 0 : KdataBackup = 0
        Return dir
    End Function

    ''' <summary>Reads the sample data file name into the globals, as the data-file read does.</summary>
    Public Sub ReadData(ByVal dir As String, ByVal name As String)
        Fm = Path.Combine(dir, name)
        DfileInputU(Fm)
        Dfile2InputU(Fstruct)
    End Sub

    Public Class Answerer
        Implements IDisposable
        Private WithEvents Tick As New Timer With {.Interval = 50}
        Private ReadOnly Answers As Queue(Of DialogResult)
        ''' <summary>"caption: text" of each message box closed, in order.</summary>
        Public ReadOnly Messages As New List(Of String)
        Public FileDialogs As Integer
        Private ReadOnly Handled As New HashSet(Of Form)

        ''' <summary>Message boxes get the answers in turn, then OK; file dialogs take their default
        ''' name.</summary>
        Public Sub New(ByVal ParamArray answers() As DialogResult)
            Me.Answers = New Queue(Of DialogResult)(answers)
            Tick.Start()
        End Sub

        Private Sub Tick_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tick.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                If Not f.Modal Or f.GetType().Namespace = "Bars3VibRes" OrElse Not Handled.Add(f) Then Continue For
                If f.GetType().Name = "MessageBoxForm" Then
                    Dim t = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    Messages.Add(f.Text & ": " & CStr(t.GetValue(f)))
                    f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
                ElseIf f.AcceptButton IsNot Nothing Then
                    FileDialogs += 1
                    ' Posted, so that a prompt the dialog opens is answered by a later tick.
                    f.BeginInvoke(New MethodInvoker(AddressOf f.AcceptButton.PerformClick))
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Tick.Stop()
            Tick.Dispose()
        End Sub
    End Class

    ''' <summary>The open form of the given type that the program showed last.</summary>
    Public Function Opened(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    ''' <summary>
    ''' 計算 > 振動応答計算の実行 on a sample data file: Bars3VRCalc reads it, Bars3VRCal2 takes the
    ''' conditions (TimeMax, DTime, NstepF, Nstep or NKmax, NdivCyc, EpsCalc) and runs Bars3VRCal3.
    ''' Returns the result file and the messages shown.
    ''' </summary>
    Public Function RunCalc(ByVal dir As String, ByVal name As String, ByVal ParamArray cond() As String) As String
        Fm = Path.Combine(dir, name)
        Using ans As New Answerer()
            Dim calc As New Bars3VRCalc
            calc.Show()
            calc.Button1.PerformClick()
            Dim cal2 = Opened(Of Bars3VRCal2)()
            Dim boxes = If(KAnal = 0, {cal2.TextBox1, cal2.TextBox2, cal2.TextBox3, cal2.TextBox4},
                           {cal2.TextBox5, cal2.TextBox6, cal2.TextBox7})
            For i As Integer = 0 To cond.Length - 1
                boxes(i).Text = cond(i)
            Next
            cal2.Button1.PerformClick()
            Messages = ans.Messages
        End Using
        Return Fy
    End Function
    Public Messages As List(Of String)

    ''' <summary>後処理: opens Bars3VRPost for the job on the data and result files and goes on.</summary>
    Public Sub Post(ByVal kind As Integer, ByVal dat As String, ByVal rep As String)
        KindPost = kind
        Dim f As New Bars3VRPost
        f.Show()
        f.TextBox1.Text = dat
        f.TextBox2.Text = rep
        f.Button1.PerformClick()
    End Sub

    ''' <summary>Raises a mouse press ("Down"), move or release ("Up") on a control, as a user's would.</summary>
    Public Sub Mouse(ByVal c As Control, ByVal kind As String, ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        GetType(Control).GetMethod("OnMouse" & kind, BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(c, {New MouseEventArgs(button, 1, x, y, 0)})
    End Sub

    ''' <summary>
    ''' A zoom frame dragged up and to the left from (250, 250) to (150, 170) over two moves, then
    ''' refused; returns its corners as they stood before the release.
    ''' </summary>
    Public Function DragUpLeft(ByVal pb As Control) As Single()
        Mouse(pb, "Down", MouseButtons.Left, 250, 250)
        Mouse(pb, "Move", MouseButtons.Left, 200, 210)
        Mouse(pb, "Move", MouseButtons.Left, 150, 170)
        Dim corners = {Xmouse(1), Ymouse(1), Xmouse(2), Ymouse(2)}
        Using New Answerer(DialogResult.No)
            Mouse(pb, "Up", MouseButtons.Left, 150, 170)
        End Using
        Return corners
    End Function

    ''' <summary>
    ''' A middle-button pan by 60 to the right, then a middle click that does not move; returns the
    ''' view's pan offset after each.
    ''' </summary>
    Public Function PanThenClick(ByVal view As Form, ByVal pb As Control) As Single()
        Dim xmove = view.GetType().GetField("Xmove", BindingFlags.NonPublic Or BindingFlags.Instance)
        Mouse(pb, "Down", MouseButtons.Middle, 100, 100)
        Mouse(pb, "Move", MouseButtons.Middle, 160, 100)
        Mouse(pb, "Up", MouseButtons.Middle, 160, 100)
        Dim first = CSng(xmove.GetValue(view))
        Mouse(pb, "Down", MouseButtons.Middle, 200, 200)
        Mouse(pb, "Up", MouseButtons.Middle, 200, 200)
        Return {first, CSng(xmove.GetValue(view))}
    End Function

    ''' <summary>The last line of a file that starts with the given text.</summary>
    Public Function LineOf(ByVal file As String, ByVal start As String) As String
        Return IO.File.ReadAllLines(file).Last(Function(l) l.StartsWith(start))
    End Function

End Module
