Imports System.IO

''' <summary>コピー印刷 through the stand-in printer (CUPS with the cups-pdf queue, see README).</summary>
Public Class PrintTests

    <Fact>
    Public Sub CopyPrintOfTheStructureViewWritesAPdf()
        Dim dir = Sample()
        Fstruct = Path.Combine(dir, "frame.txt")
        ' The structure is read and prepared directly, with no menu, so the view opens on it.
        Dfile2InputU(Fstruct)
        Elem3DPrep()
        Dim pdfs = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Dim before = If(Directory.Exists(pdfs), Directory.GetFiles(pdfs, "*.pdf").Length, 0)
        Dim draw As New Bars3VRDraw
        draw.Show()
        draw.Button1.PerformClick()
        draw.Close()
        Dim t0 = Date.Now
        ' Printing ends outside the program, so the PDF folder under HOME is polled every 200 ms
        ' for up to 30 seconds until one new file appears.
        Do While (Not Directory.Exists(pdfs) OrElse Directory.GetFiles(pdfs, "*.pdf").Length = before) And (Date.Now - t0).TotalSeconds < 30
            Threading.Thread.Sleep(200)
        Loop
        Assert.Equal(before + 1, Directory.GetFiles(pdfs, "*.pdf").Length)
    End Sub

End Class
