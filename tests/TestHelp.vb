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

    ''' <summary>The last line of a file that starts with the given text.</summary>
    Public Function LineOf(ByVal file As String, ByVal start As String) As String
        Return IO.File.ReadAllLines(file).Last(Function(l) l.StartsWith(start))
    End Function

End Module
