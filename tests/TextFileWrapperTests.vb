Imports System.IO
Imports System.Windows.Forms
Imports Xunit

Public Class TextFileWrapperTests
    ''' <summary>
    ''' Show raises Load, so the form has set up its word detector before the file boxes are filled.
    ''' Controls are found by name among the form's top-level controls.
    ''' </summary>
    Private Function OpenWrapper(ByVal input As String, ByVal output As String) As khWordWrap_textfile.KhWordWrap
        Dim form As New khWordWrap_textfile.KhWordWrap()
        form.Show()
        form.Controls("tbInputFile").Text = input
        form.Controls("tbOutputfile").Text = output
        Return form
    End Function

    <Fact>
    Public Sub WrapMarksTheWordsOfTheFile()
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.WriteAllText(Path.Combine(folder, "in.txt"), "ខ្ញុំស្រលាញ់ភាសាខ្មែរ Hello, world" & vbCr)
        ' A Preference folder is created under the current directory, holding a comment line and
        ' then "0". The form picks MMAModel with it, as asserted. The file is deleted once the
        ' form is open, and the detector stays as chosen.
        Dim settings As String = Path.Combine(Directory.CreateDirectory("Preference").FullName, "AlgoSetting.dat")
        File.WriteAllText(settings, "# Author : ElreRio" & vbLf & "0" & vbLf)
        Dim form = OpenWrapper(Path.Combine(folder, "in.txt"), Path.Combine(folder, "out.txt"))
        File.Delete(settings)
        Assert.IsType(Of PLCErrorWordDetector.MMAModel)(form.khmerworddetector)
        Dim said = Answered(Sub() CType(form.Controls("bntWraptext"), Button).PerformClick())
        form.Close()
        Dim z As String = ChrW(&H200B)
        ' The comma is a segment of its own, so a mark also falls between Hello and it. The final
        ' vbCr is kept.
        Assert.Equal("ខ្ញុំ" & z & "ស្រលាញ់" & z & "ភាសាខ្មែរ Hello" & z & ", world" & vbCr, File.ReadAllText(Path.Combine(folder, "out.txt")))
        Assert.Equal({"The process has been successfully completed."}, said)
    End Sub

    <Fact>
    Public Sub MissingInputIsReportedAndNothingWritten()
        Dim folder As String = Path.GetTempPath()
        Dim output As String = Path.Combine(folder, Path.GetRandomFileName())
        Dim form = OpenWrapper(Path.Combine(folder, "no-such-file.txt"), output)
        ' With no source file, one message box is shown and the output file is never created.
        Dim said = Answered(Sub() CType(form.Controls("bntWraptext"), Button).PerformClick())
        form.Close()
        Assert.False(File.Exists(output))
        Assert.StartsWith("The source file does not exist..", said.Single())
    End Sub
End Class
