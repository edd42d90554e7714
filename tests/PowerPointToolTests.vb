Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' Runs the PowerPoint tool's Form1 directly, through its private fields and method, on
''' presentations kept as XML files.
''' </summary>
Public Class PowerPointToolTests
    ''' <summary>
    ''' A zero-width space, the mark the tools put between Khmer words.
    ''' </summary>
    Private Shared ReadOnly Z As String = ChrW(&H200B)

    ''' <summary>
    ''' Runs Form1 of PowerPointLineBreaker.exe, as it stands once it has attached to PowerPoint, on
    ''' a presentation of one slide with these shapes, and gives back the presentation file.
    ''' </summary>
    Private Shared Function WrapSlide(ByVal shapes As String, Optional ByVal runs As Integer = 1) As XDocument
        ' The slide XML goes to a temp file named in an environment variable. The test later reads
        ' that file back to see what the tool wrote.
        Dim file As String = Path.GetTempFileName()
        System.IO.File.WriteAllText(file, "<presentation><slide>" & shapes & "</slide></presentation>")
        Environment.SetEnvironmentVariable("STANDIN_POWERPOINT_PRESENTATION", file)
        Try
            For run As Integer = 1 To runs
                Dim form As New Khmer_WordWrapping_PowerPoint_Automation.Form1()
                Dim fields As Type = form.GetType()
                ' These private fields are filled here so that getDataFromPP can run without the
                ' form being shown or attaching itself.
                fields.GetField("ppapp", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, New Microsoft.Office.Interop.PowerPoint.Application())
                fields.GetField("worddetector", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, New PLCErrorWordDetector.WordBigramModel())
                Answered(Sub() fields.GetMethod("getDataFromPP", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, Nothing))
            Next
        Finally
            ' The variable is cleared in Finally so no later test reads this file.
            Environment.SetEnvironmentVariable("STANDIN_POWERPOINT_PRESENTATION", Nothing)
        End Try
        Return XDocument.Load(file)
    End Function

    <Fact>
    Public Sub SentencesOfTextShapesAreMarkedOnceAndKeepTheirEnds()
        ' Two runs, yet marks appear once each and only between Khmer words. The English sentences
        ' and the line break are kept as they were.
        Dim show As XDocument = WrapSlide("<shape name=""TextBox 1"">ខ្ញុំស្រលាញ់ភាសាខ្មែរ Hello world. Is it?" & vbLf & "សួស្តីពិភពលោក</shape>", 2)
        Assert.Equal("ខ្ញុំ" & Z & "ស្រលាញ់" & Z & "ភាសាខ្មែរ Hello world. Is it?" & vbLf & "សួស្តី" & Z & "ពិភពលោក", show.Root.Value)
    End Sub

    <Fact>
    Public Sub ShapesAreTakenByNameWithGroupItemsAndTableCells()
        Dim show As XDocument = WrapSlide("<shape name=""Picture 1"">ខ្ញុំស្រលាញ់</shape><shape name=""Oval 2"">ខ្ញុំស្រលាញ់</shape>" &
            "<shape name=""Group 3""><shape name=""Rectangle 4"">សួស្តីពិភពលោក</shape><shape name=""Line 5"">សួស្តីពិភពលោក</shape></shape>" &
            "<shape name=""Group 6""><table><row><cell>ខ្ញុំ" & Z & Z & "ស្រលាញ់</cell><cell>Yes!</cell></row></table></shape>")
        ' Leaves come in document order. The picture and the line stay unmarked, while the oval,
        ' the rectangle (which gains a trailing mark) and the table cell are marked. The doubled
        ' mark in the cell becomes one.
        Assert.Equal({"ខ្ញុំស្រលាញ់", "ខ្ញុំ" & Z & "ស្រលាញ់", "សួស្តី" & Z & "ពិភពលោក" & Z, "សួស្តីពិភពលោក", "ខ្ញុំ" & Z & "ស្រលាញ់", "Yes!"},
                     show.Descendants().Where(Function(e) Not e.HasElements).Select(Function(e) e.Value))
    End Sub
End Class
