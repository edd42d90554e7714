Imports System.IO
Imports System.Reflection
Imports BrivoNor
Imports Microsoft.Office.Interop.Word
Imports Xunit

''' <summary>
''' Tests KhmerPhrase scanning, the Word tool's Form1 and the console program, all on in-process
''' Word documents.
''' </summary>
Public Class WordToolsTests
    Private Shared ReadOnly Z As String = ChrW(&H200B)

    ''' <summary>
    ''' xUnit makes a new class instance for each test, so each test gets its own Application.
    ''' </summary>
    Private ReadOnly Word As New Application

    ''' <summary>
    ''' Paragraphs are joined and ended with vbCr, Word's paragraph mark, so doc.Paragraphs gives
    ''' one paragraph per argument.
    ''' </summary>
    Private Function NewDocument(ByVal ParamArray paragraphs As String()) As Document
        Dim doc As Document = Word.Documents.Add()
        doc.Range.Text = String.Join(vbCr, paragraphs) & vbCr
        Return doc
    End Function

    ''' <summary>A KhmerPhrase whose handler notes each phrase and puts it in "(*" "*)".</summary>
    Private Shared Function Marker(ByVal doc As Document, ByVal said As List(Of String)) As KhmerPhrase
        ' The handler reads PhraseText and sets ReplaceText during PhraseChange. The expected
        ' texts show the replacement written where the phrase stood.
        Dim phrase As New KhmerPhrase(doc)
        AddHandler phrase.PhraseChange, Sub()
                                            said.Add(phrase.PhraseText)
                                            phrase.ReplaceText = "(*" & phrase.PhraseText & "*)"
                                        End Sub
        Return phrase
    End Function

    Private Shared Sub ScanParagraphs(ByVal doc As Document, ByVal phrase As KhmerPhrase, ByVal type As KhmerPhrase.PhraseType)
        ' Each paragraph's range is scanned on its own.
        For Each para As Paragraph In doc.Paragraphs
            phrase.GetKhmerPhrase(para.Range, type, "")
        Next
    End Sub

    <Fact>
    Public Sub ConsoleProgramLogsAndMarksEachPhraseOfTheOpenDocument()
        Dim file As String = Path.GetTempFileName()
        System.IO.File.WriteAllLines(file, {"សួស្តីពិភពលោក Hello", "ភាសាខ្មែរ។ world"})
        ' The console program's main opens the document file named here. The file's lines become
        ' paragraphs, and the marked text is saved back to the same file.
        Environment.SetEnvironmentVariable("STANDIN_WORD_DOCUMENT", file)
        Try
            Answered(Sub() GetType(KhmerPhrase).Assembly.GetType("BrivoNor.Module1").GetMethod("main").Invoke(Nothing, Nothing))
        Finally
            Environment.SetEnvironmentVariable("STANDIN_WORD_DOCUMENT", Nothing)
        End Try
        Assert.Equal({"(*សួស្តីពិភពលោក*) Hello", "(*ភាសាខ្មែរ។*) world"}, System.IO.File.ReadAllLines(file))
        ' Phase.txt, in the working directory, has one block per paragraph. Each block is a
        ' header, then each phrase after ">>" with a tab and its font name, then a separator line.
        Assert.Equal({"Paragraph 1", ">>សួស្តីពិភពលោក" & vbTab & "Times New Roman", "+++++++++++++++++++++", "Paragraph 2", ">>ភាសាខ្មែរ។" & vbTab & "Times New Roman", "+++++++++++++++++++++"}, System.IO.File.ReadAllLines("Phase.txt"))
    End Sub

    ''' <summary>Form1 of wordLineBreaker.exe, as it stands once it has attached to Word.</summary>
    Private Sub WrapWithForm(ByVal doc As Document)
        ' Fills the private fields and property that attaching to Word would set, then calls
        ' startWrapping.
        Dim form As New Khmer_Line_breaking.Form1()
        Dim fields As Type = form.GetType()
        fields.GetField("wapp", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, Word)
        fields.GetField("wdoc", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, doc)
        fields.GetField("khmerworddetector", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, New PLCErrorWordDetector.WordBigramModel())
        fields.GetProperty("objword", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, New KhmerPhrase(doc))
        fields.GetMethod("startWrapping", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, Nothing)
    End Sub

    <Fact>
    Public Sub WordToolMarksTheWordsOfEachKhmerPhraseOnceOnly()
        Dim doc As Document = NewDocument("ខ្ញុំស្រលាញ់ភាសាខ្មែរ Hello world", "សួស្តី" & Z & "ពិភពលោក", "ឆ្នាំ២០២៦។")
        WrapWithForm(doc)
        ' Running twice with the same expected text shows no second mark is added. The paragraph
        ' that is already marked, and the third one, stay unchanged.
        WrapWithForm(doc)
        Assert.Equal("ខ្ញុំ" & Z & "ស្រលាញ់" & Z & "ភាសាខ្មែរ Hello world" & vbCr & "សួស្តី" & Z & "ពិភពលោក" & vbCr & "ឆ្នាំ២០២៦។" & vbCr, doc.Range.Text)
    End Sub

    <Fact>
    Public Sub WordToolKeepsToTheSelection()
        Dim doc As Document = NewDocument("ខ្ញុំស្រលាញ់ ភាសាខ្មែរ")
        ' Only part of the first paragraph is selected, so only that phrase is marked and the word
        ' after the blank is untouched.
        doc.Range(0, 11).Select()
        WrapWithForm(doc)
        Assert.Equal("ខ្ញុំ" & Z & "ស្រលាញ់ ភាសាខ្មែរ" & vbCr, doc.Range.Text)
    End Sub

    <Fact>
    Public Sub APhraseEndsAtTheFirstWordThatIsNotKhmer()
        Dim said As New List(Of String)
        Dim doc As Document = NewDocument("ខ្ញុំស្រលាញ់ Hello ភាសា, ខ្មែរ")
        ' The Latin word ends a phrase and the blank splits phrases, while the comma stays with
        ' the Khmer text before it.
        ScanParagraphs(doc, Marker(doc, said), KhmerPhrase.PhraseType.KhmerUnicode)
        Assert.Equal({"ខ្ញុំស្រលាញ់", "ភាសា,", "ខ្មែរ"}, said)
        Assert.Equal("(*ខ្ញុំស្រលាញ់*) Hello (*ភាសា,*) (*ខ្មែរ*)" & vbCr, doc.Range.Text)
    End Sub

    <Fact>
    Public Sub NestedStoriesAreScannedWhereTheyStand()
        Dim said As New List(Of String)
        Dim doc As Document = NewDocument("ក Latin", "ខ end")
        doc.Comments.Add(doc.Range(0, 1), "មតិ")
        doc.Footnotes.Add(doc.Range(7, 7), , "លេខ")
        doc.Endnotes.Add(doc.Range(14, 14), , "ចុង")
        doc.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, 0, 0, 100, 50, doc.Range(0, 0)).TextFrame.TextRange.Text = "ប្រអប់"
        doc.Sections(1).Headers(WdHeaderFooterIndex.wdHeaderFooterPrimary).Range.Text = "ក្បាល"
        doc.Sections(1).Footers(WdHeaderFooterIndex.wdHeaderFooterPrimary).Range.Text = "Page ជើង"
        Dim phrase As KhmerPhrase = Marker(doc, said)
        ' Headers and footers are scanned first, so their phrases lead the list. The paragraph
        ' scan then meets the comment, the text box anchored at 0, ក, the footnote, ខ and the
        ' endnote in the order their anchors stand.
        phrase.AccessHeaderFooter(KhmerPhrase.PhraseType.KhmerUnicode)
        ScanParagraphs(doc, phrase, KhmerPhrase.PhraseType.KhmerUnicode)
        Assert.Equal({"ក្បាល", "ជើង", "មតិ", "ប្រអប់", "ក", "លេខ", "ខ", "ចុង"}, said)
        ' ChrW(2) is Word's mark for a footnote or endnote reference, kept in the main text where
        ' each note was anchored.
        Assert.Equal("(*ក*) Latin" & ChrW(2) & vbCr & "(*ខ*) end" & ChrW(2) & vbCr, doc.Range.Text)
        Assert.Equal("(*មតិ*)", doc.Comments(1).Range.Text)
        Assert.Equal("(*លេខ*)", doc.Footnotes(1).Range.Text)
        Assert.Equal("(*ចុង*)", doc.Endnotes(1).Range.Text)
        Assert.Equal("(*ប្រអប់*)", doc.Shapes(1).TextFrame.TextRange.Text)
        ' Only the Khmer part of the footer is marked; "Page" stays as it was.
        Assert.Equal("Page (*ជើង*)", doc.Sections(1).Footers(WdHeaderFooterIndex.wdHeaderFooterPrimary).Range.Text)
    End Sub

    <Fact>
    Public Sub GroupItemsAndWordArtAreScannedToo()
        Dim said As New List(Of String)
        Dim grouped As Document = NewDocument("Latin")
        For Each text As String In {"មួយ", "ពីរ"}
            grouped.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, 0, 0, 100, 50).TextFrame.TextRange.Text = text
        Next
        grouped.Shapes.Range({grouped.Shapes(1).Name, grouped.Shapes(2).Name}).Group()
        ' AccessShape reaches the text boxes inside a group. The text effect, once made an inline
        ' shape, is reached by the paragraph scan through its TextEffect text.
        Marker(grouped, said).AccessShape(KhmerPhrase.PhraseType.KhmerUnicode)
        Dim art As Document = NewDocument("Latin ")
        Dim inline As InlineShape = art.Shapes.AddTextEffect(Microsoft.Office.Core.MsoPresetTextEffect.msoTextEffect1, "សិល្បៈ", "Khmer OS", 20, 0, 0, 0, 0, art.Range(6, 6)).ConvertToInlineShape()
        ScanParagraphs(art, Marker(art, said), KhmerPhrase.PhraseType.KhmerUnicode)
        Assert.Equal({"មួយ", "ពីរ", "សិល្បៈ"}, said)
        Assert.Equal({"(*មួយ*)", "(*ពីរ*)", "(*សិល្បៈ*)"}, {grouped.Shapes(1).GroupItems(1).TextFrame.TextRange.Text, grouped.Shapes(1).GroupItems(2).TextFrame.TextRange.Text, inline.TextEffect.Text})
    End Sub

    <Fact>
    Public Sub HyperlinkDisplayTextIsOnePhraseAndLatinOnesPassWithoutError()
        Dim said As New List(Of String)
        Dim doc As Document = NewDocument("Visit site", "ក ភាសា", "មើល ភាសា ខ្មែរ នេះ")
        ' The first link shows "site", which is reported as a phrase though it is Latin. The
        ' second covers ភាសា. The third covers 22 to 32, "ភាសា ខ្មែរ", which is reported as one
        ' phrase despite its blank.
        doc.Hyperlinks.Add(doc.Range(6, 10), "http://localhost/", , , "site")
        doc.Hyperlinks.Add(doc.Range(13, 17), "http://localhost/km")
        doc.Hyperlinks.Add(doc.Range(22, 32), "http://localhost/km")
        ScanParagraphs(doc, Marker(doc, said), KhmerPhrase.PhraseType.KhmerUnicode)
        Assert.Equal({"site", "ក", "ភាសា", "មើល", "ភាសា ខ្មែរ", "នេះ"}, said)
        Assert.Equal("(*ភាសា*)", doc.Hyperlinks(2).TextToDisplay)
        Assert.Equal("Visit (*site*) " & vbCr & "(*ក*) (*ភាសា*) " & vbCr & "(*មើល*) (*ភាសា ខ្មែរ*) (*នេះ*)" & vbCr, doc.Range.Text)
        Dim legacy As Document = NewDocument("kMBuCa site kMBuCa")
        legacy.Range(0, 6).Font.Name = "Limon S1"
        legacy.Range(12, 18).Font.Name = "Limon S1"
        legacy.Hyperlinks.Add(legacy.Range(7, 11), "http://localhost/")
        ' With KhmerASCII, runs in the legacy font are phrases. The Latin hyperlink between them
        ' passes without error and stays unmarked.
        ScanParagraphs(legacy, Marker(legacy, said), KhmerPhrase.PhraseType.KhmerASCII)
        Assert.Equal("(*kMBuCa*) site (*kMBuCa*)" & vbCr, legacy.Range.Text)
    End Sub

    <Fact>
    Public Sub LegacyFontPhrasesTakeTheMappedFontAndSize()
        Dim said As New List(Of String)
        Dim doc As Document = NewDocument("Khmer text kMBuCa", "plain")
        doc.Range(11, 17).Font.Name = "Limon S1"
        doc.Range(11, 17).Font.Size = 16
        ScanParagraphs(doc, Marker(doc, said), KhmerPhrase.PhraseType.KhmerASCII)
        Assert.Equal({"kMBuCa"}, said)
        ' The six-character phrase gains the four characters of "(*" and "*)", so it spans 11 to
        ' 21. That span takes the mapped font for both Latin and complex script, and size 12 for
        ' both in place of 16.
        Dim mapped As Range = doc.Range(11, 21)
        Assert.Equal({"(*kMBuCa*)", "Khmer OS System", "Khmer OS System"}, {mapped.Text, mapped.Font.Name, mapped.Font.NameBi})
        Assert.Equal({12.0F, 12.0F}, {mapped.Font.Size, mapped.Font.SizeBi})
    End Sub

    <Fact>
    Public Sub AFailingScanIsLoggedThenRethrown()
        Dim doc As Document = NewDocument("ភាសា")
        Dim phrase As New KhmerPhrase(doc)
        AddHandler phrase.PhraseChange, Sub() Throw New InvalidOperationException("handler failed")
        ' Deleting Error.log first means the end checked below comes from this run. The handler's
        ' exception reaches the caller with its own type, after a line of message, phrase text and
        ' " IN:" is written.
        System.IO.File.Delete("Error.log")
        Assert.Throws(Of InvalidOperationException)(Sub() phrase.GetKhmerPhrase(doc.Range, KhmerPhrase.PhraseType.KhmerUnicode))
        Assert.EndsWith(vbTab & "handler failed" & vbTab & "ភាសា " & vbTab & " IN:" & vbCrLf, System.IO.File.ReadAllText("Error.log"))
    End Sub
End Class
