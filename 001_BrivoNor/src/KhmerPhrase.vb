' Scans a Word document through Office interop for phrases of either PhraseType, reports each one
' through the PhraseChange event and, when a handler supplies replacement text, writes it back and
' switches the font using a font table. The constructor keeps the document and loads that table
' from data\FontType.dat. GetKhmerPhrase then walks a range word by word, building a phrase until
' CheckPhrase says it ends, and follows comments, footnotes and endnotes from main text, while
' shapes, inline shapes and hyperlinks go to their own helpers. AccessShape and AccessHeaderFooter
' start the same work from floating shapes and from the first section's header and footer. A
' handler reads PhraseText, PhraseFontName, StartRng and EndRng and may set ReplaceText during the
' event, since the value is consumed and cleared after each phrase.
Imports System.IO

Partial Public Class KhmerPhrase

    '================================================================= DECLARATION ========================================================================
    Public Event PhraseChange()
    ''' <summary>
    ''' KhmerUnicode selects phrases whose first character code lies between 6016 and 6137;
    ''' KhmerASCII selects phrases whose opening word carries a font listed in HSFontList.
    ''' </summary>
    Public Enum PhraseType
        KhmerUnicode = 1
        KhmerASCII = 2
    End Enum
    ''' <summary>
    ''' Replacement set by a PhraseChange handler; GetKhmerPhrase and GetHyperlinkINRange read it
    ''' right after raising the event, and it is cleared after each phrase and hyperlink, so a value
    ''' set before a scan applies to whatever is reported first.
    ''' </summary>
    Private varReplaceText As String
    ''' <summary>
    ''' Span of the last phrase reported from running text, in document character positions; the end
    ''' excludes trailing blanks.
    ''' </summary>
    Private varStartRng As Integer, varEndRng As Integer
    Private varPhraseText As String, varPhraseFontName As String
    Private varwdoc As Microsoft.Office.Interop.Word.Document
    ''' <summary>
    ''' Filled by LoadFontList: the trimmed font name is the key and the value is a two-element
    ''' string array, element 0 the font name to switch to and element 1 a size factor.
    ''' </summary>
    Private HSFontList As Hashtable
    ''' <summary>
    ''' Inside this class the bare name Range means this structure, so Word ranges are always
    ''' written with their full namespace.
    ''' </summary>
    Private Structure Range
        Dim StartRange As Integer
        Dim Endrange As Integer
    End Structure
    ''' <summary>
    ''' Phrase under construction: its text and span, plus the font name and size taken from the
    ''' word that opened it.
    ''' </summary>
    Private Structure StStringRange
        Dim Text As String
        Dim Range As Range
        Dim FontName As String
        Dim FontSize As Single
    End Structure
    ''' <summary>
    ''' Plain setter for a PhraseChange handler; the text is written later by GetKhmerPhrase or
    ''' GetHyperlinkINRange.
    ''' </summary>
    Public WriteOnly Property ReplaceText() As String
        Set(ByVal Value As String)
            varReplaceText = Value
        End Set
    End Property
    ''' <summary>
    ''' Late-bound overload: Obj must expose a Range(start, end) member, such as a Word document;
    ''' Value is written at once over StartRng to EndRng and selected, and the value also stays in
    ''' varReplaceText, which GetKhmerPhrase reads after the event returns.
    ''' </summary>
    Public WriteOnly Property ReplaceText(ByVal Obj) As String
        Set(ByVal Value As String)
            Dim tempRange = Obj.Range(varStartRng, varEndRng)
            If tempRange.Text = Nothing Then
            Else
                varReplaceText = Value
                Obj.Range(varStartRng, varEndRng).Select()
                Obj.Range(varStartRng, varEndRng).Text = varReplaceText
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same as the late-bound overload, but the caller's Range object itself is moved onto StartRng
    ''' to EndRng.
    ''' </summary>
    Public WriteOnly Property ReplaceText(ByVal MyRange As Microsoft.Office.Interop.Word.Range) As String
        Set(ByVal Value As String)
            MyRange.SetRange(varStartRng, varEndRng)
            ' VB compares a String with Nothing as with an empty string, so an empty span is
            ' skipped here.
            If MyRange.Text = Nothing Then
            Else
                varReplaceText = Value
                MyRange.Select()
                MyRange.Text = varReplaceText
            End If
        End Set
    End Property


    ''' <summary>
    ''' These read-only values are refreshed just before each PhraseChange.
    ''' </summary>
    Public ReadOnly Property StartRng() As Integer
        Get
            StartRng = varStartRng
        End Get
    End Property
    Public ReadOnly Property EndRng() As Integer
        Get
            EndRng = varEndRng
        End Get
    End Property
    Public ReadOnly Property PhraseText() As String
        Get
            PhraseText = varPhraseText
        End Get
    End Property
    Public ReadOnly Property PhraseFontName() As String
        Get
            PhraseFontName = varPhraseFontName
        End Get
    End Property
    ''' <summary>
    ''' Walks Rng one position at a time: each step takes the word at the cursor, opens a phrase or
    ''' adds to the open one, scans objects attached to that word, and when CheckPhrase says the
    ''' phrase ends, publishes it, raises PhraseChange and applies any replacement. The origins
    ''' COMMENT, SHAPE, FOOTNOTE, ENDNOTE and HEADERFOOTER stop nested calls from following
    ''' comments, shapes, footnotes and endnotes again; only COMMENT suppresses selection.
    ''' </summary>
    Public Sub GetKhmerPhrase(ByVal Rng As Microsoft.Office.Interop.Word.Range, ByVal PType As PhraseType, Optional ByVal OrgType As String = "")
        'OrgType = NOTHING is check from document
        'OrgType = COMMENT is check from getphraseInComment function in document object
        Dim structStringRange As StStringRange, BaseStrRange As Range
        Dim structStringRange2 As StStringRange
        Try
            ' Runs on every call, nested ones included, and may insert spaces before Rng.Start and
            ' Rng.End are read below.
            DocumentNormalization()
            ' wRNG and Rng are the same object, so the caller's range ends up moved.
            Dim wRNG As Microsoft.Office.Interop.Word.Range = Rng
            ' Cursor and scan end as plain integers; the end shifts whenever a replacement changes
            ' the text length.
            BaseStrRange.StartRange = Rng.Start
            BaseStrRange.Endrange = Rng.End
            structStringRange = Nothing
            Do While BaseStrRange.StartRange < BaseStrRange.Endrange
                ' One-character range at the cursor; its Words collection yields the word or words
                ' touching that position.
                wRNG.SetRange(BaseStrRange.StartRange, BaseStrRange.StartRange + 1)
                If wRNG.Words.Count > 0 Then
                    structStringRange2.Text = ""
                    structStringRange2.Range.StartRange = wRNG.Words(1).Start
                    ' When the word begins at or after the cursor the whole word is taken;
                    ' otherwise the cursor sits inside a word and only that character is taken.
                    ' With two words ending at 20, the loop leaves Endrange at 21.
                    If wRNG.Words(1).Start >= BaseStrRange.StartRange Then
                        For i = 1 To wRNG.Words.Count
                            structStringRange2.Text += wRNG.Words(i).Text
                            If i > 1 And structStringRange2.Range.Endrange = wRNG.Words(wRNG.Words.Count).End Then
                                structStringRange2.Range.Endrange += 1
                            Else
                                structStringRange2.Range.Endrange = wRNG.Words(wRNG.Words.Count).End
                            End If
                        Next
                    Else
                        structStringRange2.Text = wRNG.Text
                        structStringRange2.Range.StartRange = BaseStrRange.StartRange
                        structStringRange2.Range.Endrange = structStringRange2.Range.StartRange + 1
                    End If
                    ' Font name and size still come from the one-character range at the cursor.
                    structStringRange2.FontName = wRNG.Font.Name
                    structStringRange2.FontSize = wRNG.Font.Size
                    If OrgType <> "COMMENT" Then
                        ' Rng is the same Range object as wRNG, so this SetRange also moves
                        ' wRNG. The SetRange further down puts wRNG back on the current word span
                        ' before the comment, shape, note and hyperlink checks.
                        Rng.SetRange(structStringRange2.Range.StartRange, structStringRange2.Range.Endrange)
                        Rng.Select()
                    End If
                    ' Control characters such as paragraph marks never open a phrase; inside an
                    ' open phrase they become a single space.
                    Dim FirstChar As Char = wRNG.Words(1).Text.Chars(0)
                    If Not Char.IsControl(FirstChar) Then
                        ' Empty or Nothing text means no phrase is open.
                        If structStringRange.Text = Nothing Then
                            If structStringRange2.Text.Trim.Length > 0 Then
                                Select Case PType
                                    Case PhraseType.KhmerUnicode
                                        ' AscW reads only the first character; 6016 to 6137 are
                                        ' U+1780 to U+17F9.
                                        If AscW(structStringRange2.Text) >= 6016 And AscW(structStringRange2.Text) <= 6137 Then
                                            structStringRange.Text = structStringRange2.Text
                                            structStringRange.FontName = structStringRange2.FontName
                                            structStringRange.FontSize = structStringRange2.FontSize
                                            structStringRange.Range.StartRange = structStringRange2.Range.StartRange
                                            structStringRange.Range.Endrange = structStringRange2.Range.Endrange
                                        End If
                                    Case PhraseType.KhmerASCII
                                        ' An ASCII phrase is opened by the word's font alone,
                                        ' whatever its characters.
                                        If HSFontList.ContainsKey(structStringRange2.FontName) Then
                                            structStringRange.Text = structStringRange2.Text
                                            structStringRange.FontName = structStringRange2.FontName
                                            structStringRange.FontSize = structStringRange2.FontSize
                                            structStringRange.Range.StartRange = structStringRange2.Range.StartRange
                                            structStringRange.Range.Endrange = structStringRange2.Range.Endrange
                                        End If
                                End Select
                            End If
                        Else
                            ' Once a phrase is open, further words are appended with no type or
                            ' font check.
                            structStringRange.Text = structStringRange.Text & structStringRange2.Text
                            structStringRange.Range.Endrange = structStringRange2.Range.Endrange
                        End If
                    Else
                        structStringRange.Text = structStringRange.Text & IIf(structStringRange.Text <> Nothing, " ", Nothing)
                        structStringRange.Range.Endrange = structStringRange2.Range.Endrange
                    End If
                    ' Restores the current word span, since Rng.SetRange above may have moved it
                    ' and the checks below look for objects inside that span.
                    wRNG.SetRange(structStringRange2.Range.StartRange, structStringRange2.Range.Endrange)
                    ' The document-wide count is read first so the per-word query runs only when
                    ' the document has comments at all.
                    If OrgType <> "COMMENT" And OrgType <> "SHAPE" And OrgType <> "FOOTNOTE" And OrgType <> "ENDNOTE" And OrgType <> "HEADERFOOTER" Then
                        If varwdoc.Comments.Count > 0 Then
                            If wRNG.Comments.Count > 0 Then
                                For Each kComment As Microsoft.Office.Interop.Word.Comment In wRNG.Comments
                                    GetKhmerPhrase(kComment.Range, PType, "COMMENT")
                                Next
                            End If
                        End If
                    End If
                    If OrgType <> "SHAPE" And OrgType <> "FOOTNOTE" And OrgType <> "ENDNOTE" And OrgType <> "COMMENT" And OrgType <> "HEADERFOOTER" Then
                        If varwdoc.Shapes.Count > 0 Then
                            If wRNG.ShapeRange.Count > 0 Then
                                For Each pShape As Microsoft.Office.Interop.Word.Shape In wRNG.ShapeRange
                                    GetShapeINRange(pShape, PType)
                                Next
                            End If
                        End If
                    End If
                    ' Inline shapes are handed on whatever the origin is.
                    If wRNG.InlineShapes.Count > 0 Then
                        For Each kInlineShape As Microsoft.Office.Interop.Word.InlineShape In wRNG.InlineShapes
                            GetInLShapeINRange(kInlineShape, PType)
                        Next
                    End If
                    If wRNG.Hyperlinks.Count > 0 Then
                        For Each KHyper As Microsoft.Office.Interop.Word.Hyperlink In wRNG.Hyperlinks
                            If KHyper.TextToDisplay.Length > 0 Then
                                ' The blanks of the current word after the hyperlink are skipped
                                ' with it, and its length is taken before it may be replaced.
                                Dim ReplaceTextLen As Integer = Math.Max(0, wRNG.End - KHyper.Range.End), DisplayTextLen As Integer = KHyper.TextToDisplay.Length
                                GetHyperlinkINRange(KHyper, PType)
                                structStringRange.Text = KHyper.TextToDisplay
                                ' The cursor jumps past the hyperlink and its trailing blanks, and
                                ' the scan end moves by the change in display length: 'abc'
                                ' replaced by 'abcde' grows Endrange by 2. Any open phrase is
                                ' dropped.
                                wRNG.SetRange(KHyper.Range.Start, KHyper.Range.End + ReplaceTextLen)
                                BaseStrRange.StartRange = KHyper.Range.End + ReplaceTextLen
                                BaseStrRange.Endrange = BaseStrRange.Endrange + (KHyper.TextToDisplay.Length - DisplayTextLen)
                                structStringRange = Nothing
                                varReplaceText = Nothing
                            End If
                        Next
                    End If
                    If OrgType <> "FOOTNOTE" And OrgType <> "ENDNOTE" And OrgType <> "COMMENT" And OrgType <> "SHAPE" And OrgType <> "HEADERFOOTER" Then
                        If varwdoc.Footnotes.Count > 0 Then
                            If wRNG.Footnotes.Count > 0 Then
                                For i = 1 To wRNG.Footnotes.Count
                                    GetKhmerPhrase(wRNG.Footnotes(i).Range, PType, "FOOTNOTE")
                                Next
                            End If
                        End If
                    End If
                    If OrgType <> "ENDNOTE" And OrgType <> "FOOTNOTE" And OrgType <> "COMMENT" And OrgType <> "SHAPE" And OrgType <> "HEADERFOOTER" Then
                        If varwdoc.Endnotes.Count > 0 Then
                            If wRNG.Endnotes.Count > 0 Then
                                For i = 1 To wRNG.Endnotes.Count
                                    GetKhmerPhrase(wRNG.Endnotes(i).Range, PType, "ENDNOTE")
                                Next
                            End If
                        End If
                    End If
                    If structStringRange.Text <> Nothing Then
                        ' When CheckPhrase is False the cursor moves to the word's end and the
                        ' phrase stays open for the next word.
                        If CheckPhrase(structStringRange, BaseStrRange, PType) Then
                            Dim ChkPhrase As Boolean = False
                            Select Case PType
                                Case PhraseType.KhmerASCII
                                    ' Both cases test the digit count of the first character's
                                    ' code: under 1000 for ASCII, 1000 to 9999 for Unicode. A
                                    ' phrase failing it is dropped without an event.
                                    ChkPhrase = AscW(structStringRange.Text).ToString.Length < 4
                                Case PhraseType.KhmerUnicode
                                    ChkPhrase = AscW(structStringRange.Text).ToString.Length = 4
                            End Select
                            If ChkPhrase Then
                                varPhraseText = structStringRange.Text.Trim
                                varStartRng = structStringRange.Range.StartRange
                                ' EndRng covers only the trimmed text: 'abc ' starting at 10 gives
                                ' EndRng 13.
                                structStringRange.Range.Endrange = structStringRange.Range.StartRange + structStringRange.Text.Trim.Length
                                varEndRng = structStringRange.Range.Endrange
                                varPhraseFontName = structStringRange.FontName
                                ' Handlers may set ReplaceText here; it is checked immediately
                                ' afterwards.
                                RaiseEvent PhraseChange()
                                If varReplaceText <> Nothing Then
                                    wRNG.SetRange(varStartRng, varEndRng)
                                    If wRNG.Text <> Nothing Then
                                        If OrgType <> "COMMENT" Then wRNG.Select()
                                        wRNG.Text = varReplaceText
                                        ' Only fonts in the table are mapped: the size becomes the
                                        ' old size times element 1, converted from its text, so 12
                                        ' with factor 1.5 gives 18, and the name becomes element
                                        ' 0, for both the regular and Bi settings.
                                        If HSFontList.ContainsKey(structStringRange.FontName) Then
                                            wRNG.Font.Size = structStringRange.FontSize * HSFontList(structStringRange.FontName)(1)
                                            wRNG.Font.Name = HSFontList(structStringRange.FontName)(0)
                                            wRNG.Font.SizeBi = structStringRange.FontSize * HSFontList(structStringRange.FontName)(1)
                                            wRNG.Font.NameBi = HSFontList(structStringRange.FontName)(0)
                                        End If
                                        structStringRange.Text = varReplaceText
                                    End If
                                End If
                                ' Cursor and scan end shift by the length change: 'abc' at 10 to
                                ' 13 replaced by 'wxyz' gives a delta of 1, so scanning resumes at
                                ' 14 and Endrange grows by 1; without replacement the delta is 0.
                                BaseStrRange.StartRange = structStringRange.Range.Endrange + (structStringRange.Text.Trim.Length - varPhraseText.Length)
                                BaseStrRange.Endrange = BaseStrRange.Endrange + (structStringRange.Text.Trim.Length - varPhraseText.Length)
                            Else
                                BaseStrRange.StartRange = structStringRange.Range.Endrange
                            End If
                            ' Accumulator and replacement are reset whether or not the phrase was
                            ' published.
                            structStringRange = Nothing
                            varReplaceText = Nothing
                        Else
                            BaseStrRange.StartRange = structStringRange.Range.Endrange
                        End If
                    Else
                        ' With no open phrase the cursor skips to the end of the current span and
                        ' only ever moves forward.
                        If BaseStrRange.StartRange < wRNG.End Then BaseStrRange.StartRange = wRNG.End
                    End If
                End If
            Loop
        Catch ex As Exception
            '@@ SAVE ERROR
            Dim strError As String
            ' Each recursion level logs the open phrase, or NOTHING, with its origin before
            ' rethrowing, so one failure in a nested call is logged once per level.
            If structStringRange.Text <> Nothing Then
                strError = structStringRange.Text & vbTab & " IN:" & OrgType
            Else
                strError = "NOTHING" & vbTab & " IN:" & OrgType
            End If
            SaveError(ex.Message, strError)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Trims every non-blank hyperlink display text and inserts a space before and after each
    ''' hyperlink whose neighbouring character is something else; at the document's start or end
    ''' only the side with a neighbour is checked. Inserted spaces shift later positions, which is
    ''' why GetKhmerPhrase calls it before reading its range.
    ''' </summary>
    Private Sub DocumentNormalization()
        Try
            'Normalize HyperLink
            If varwdoc.Hyperlinks.Count > 0 Then
                Dim HyperTemp As Microsoft.Office.Interop.Word.Range
                For Each hyp As Microsoft.Office.Interop.Word.Hyperlink In varwdoc.Hyperlinks
                    If hyp.TextToDisplay.Trim.Length > 0 Then
                        hyp.TextToDisplay = hyp.TextToDisplay.Trim
                        If hyp.Range.Start > 0 Then
                            'Get range hyp.Range.Start-1 to hyp.Range.Start
                            Dim preChar As Microsoft.Office.Interop.Word.Range = varwdoc.Range(hyp.Range.Start - 1, hyp.Range.Start)
                            If preChar.Text <> " " Then
                                varwdoc.Range(hyp.Range.Start, hyp.Range.Start).Text = " "
                            End If
                        End If
                        If hyp.Range.End < varwdoc.Range.End Then
                            HyperTemp = varwdoc.Range(hyp.Range.End, hyp.Range.End + 1)
                            If HyperTemp.Text <> " " Then
                                varwdoc.Range(hyp.Range.End, hyp.Range.End).Text = " "
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Reports a text hyperlink's display text as a phrase and replaces it when the handler sets
    ''' ReplaceText; hyperlinks on shapes go to the shape helpers. For Unicode the text is reported
    ''' with no character check, for ASCII only when the hyperlink's font is in the table. StartRng
    ''' and EndRng keep their old values, and varReplaceText is left for the caller to clear.
    ''' </summary>
    Private Sub GetHyperlinkINRange(ByVal Hyper As Microsoft.Office.Interop.Word.Hyperlink, ByVal PType As PhraseType)
        Try
            'msoHyperlinkRange	0	Hyperlink is based on a range of text in the document.
            'msoHyperlinkInlineShape	2	Hyperlink is attached to an inline shape.
            'msoHyperlinkShape	1	Hyperlink is attached to a shape.
            Select Case Hyper.Type
                Case Microsoft.Office.Core.MsoHyperlinkType.msoHyperlinkInlineShape
                    GetInLShapeINRange(Hyper.Shape, PType)
                Case Microsoft.Office.Core.MsoHyperlinkType.msoHyperlinkRange
                    If Hyper.TextToDisplay.Length > 0 Then
                        Select Case PType
                            Case PhraseType.KhmerUnicode
                                varPhraseText = Hyper.TextToDisplay
                                varPhraseFontName = Hyper.Range.Font.Name
                                RaiseEvent PhraseChange()
                                If varReplaceText <> Nothing Then Hyper.TextToDisplay = varReplaceText
                            Case PhraseType.KhmerASCII
                                If HSFontList.ContainsKey(Hyper.Range.Font.Name) Then
                                    varPhraseText = Hyper.TextToDisplay
                                    varPhraseFontName = Hyper.Range.Font.Name
                                    RaiseEvent PhraseChange()
                                    If varReplaceText <> Nothing Then Hyper.TextToDisplay = varReplaceText
                                End If
                        End Select
                    End If
                Case Microsoft.Office.Core.MsoHyperlinkType.msoHyperlinkShape
                    GetShapeINRange(Hyper.Shape, PType)
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Walks every floating shape of the document; canvas shapes are skipped.
    ''' </summary>
    Public Sub AccessShape(ByVal PType As PhraseType)
        For Each kShape As Microsoft.Office.Interop.Word.Shape In varwdoc.Shapes
            If kShape.Type <> Microsoft.Office.Core.MsoShapeType.msoCanvas Then GetShapeINRange(kShape, PType)
        Next
    End Sub
    ''' <summary>
    ''' Covers only the first section's primary header and footer; the HEADERFOOTER origin stops
    ''' recursion into comments, shapes, footnotes and endnotes but still lets the scan select text.
    ''' </summary>
    Public Sub AccessHeaderFooter(ByVal PType As PhraseType)
        GetKhmerPhrase(varwdoc.Sections(1).Headers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range, PType, "HEADERFOOTER")
        GetKhmerPhrase(varwdoc.Sections(1).Footers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range, PType, "HEADERFOOTER")
    End Sub
    '=================================================================================================================================================================
    '================================================================= "New" Statement ===============================================================================
    Public Sub New(ByVal Wdoc As Microsoft.Office.Interop.Word.Document)
        varwdoc = Wdoc
        ' LoadFontList throws if the file cannot be opened, so no instance exists without a font
        ' table.
        LoadFontList()
    End Sub
    '=================================================================================================================================================================
    '================================================================= Method Utility= ================================================================================
    Private Function CheckPhrase(ByVal strRange As StStringRange, ByVal BaseRange As Range, ByVal PType As PhraseType) As Boolean
        Dim iCharCode As Integer
        Select Case PType
            Case PhraseType.KhmerASCII
                If (strRange.Text.Trim <> "" AndAlso (Not CheckChar(strRange.Text.Substring(strRange.Text.Length - 1)) Or (strRange.Range.Endrange = BaseRange.Endrange And strRange.Text.Trim <> ""))) Then
                    iCharCode = AscW(strRange.Text)
                    If iCharCode.ToString.Length < 4 Then
                        CheckPhrase = True
                    End If
                End If
            Case PhraseType.KhmerUnicode
                If (strRange.Text.Trim <> "" AndAlso (CheckUnicodeChar(strRange.Text.Substring(strRange.Text.Length - 1)) Or (strRange.Range.Endrange = BaseRange.Endrange And strRange.Text.Trim <> ""))) Then
                    iCharCode = AscW(strRange.Text)
                    If iCharCode.ToString.Length = 4 Then
                        CheckPhrase = True
                    End If
                End If
        End Select
    End Function
    ''' <summary>
    ''' Codes 33 to 126, 161 to 254 and 8216 to 8217 count as phrase characters; anything else, a
    ''' space included, lets CheckPhrase end an ASCII phrase.
    ''' </summary>
    Private Function CheckChar(ByVal KhChar As String) As Boolean
        Dim LngChar As Integer = CInt(IIf(KhChar <> Nothing, AscW(KhChar), -1))
        If (LngChar >= 33 And LngChar <= 126) Or (LngChar >= 161 And LngChar <= 254) Or (LngChar >= 8216 And LngChar <= 8217) Then
            CheckChar = True
        Else
            CheckChar = False
        End If
    End Function
    ''' <summary>
    ''' True for a code with fewer than four digits, below 1000, so a space or Latin letter ends a
    ''' Unicode phrase.
    ''' </summary>
    Private Function CheckUnicodeChar(ByVal KhChar As String) As Boolean
        Dim LngChar As Integer = CInt(IIf(KhChar <> Nothing, AscW(KhChar), -1))
        If LngChar.ToString.Length < 4 Then
            CheckUnicodeChar = True
        Else
            CheckUnicodeChar = False
        End If
    End Function
    ''' <summary>
    ''' Font-aware variant: Asc gives the code in the system ANSI code page, 32 is accepted too, and
    ''' the font must be in HSFontList.
    ''' </summary>
    Private Function CheckChar(ByVal FontName As String, ByVal KhChar As String) As Boolean
        Dim LngChar As Integer = CInt(IIf(KhChar <> Nothing, [Asc](KhChar), -1))
        If HSFontList.ContainsKey(FontName) And ((LngChar >= 32 And LngChar <= 126) Or (LngChar >= 161 And LngChar <= 254) Or (LngChar >= 8216 And LngChar <= 8217)) Then
            CheckChar = True
        Else
            CheckChar = False
        End If
    End Function
    ''' <summary>
    ''' Reads data\FontType.dat relative to the current directory, one entry per line as
    ''' name=font=factor; lines starting with #, ; or ' and blank lines are skipped, the first entry
    ''' for a repeated name wins, and every other line needs at least three fields.
    ''' </summary>
    Private Sub LoadFontList()
        Dim FileToOpen As String = "data\FontType.dat"
        Using InStream As New StreamReader(FileToOpen)
            Dim strLine() As String = New String(2) {}
            Dim oneLine As String
            Dim i As Integer
            HSFontList = New Hashtable()
            i = 0
            While InStream.Peek() >= 0
                oneLine = InStream.ReadLine()
                ' Splitting 'A=B=1.2' gives A, B and 1.2; fields 1 and 2 are kept untrimmed and
                ' any fourth field is ignored.
                strLine = oneLine.Split("=".ToCharArray)
                If Not IsNothing(strLine) Then
                    If strLine(0).Trim.Length > 0 Then
                        Select Case CStr(strLine(0).Trim.Chars(0))
                            Case "#", ";", "'"
                            Case Else   'Contruct List
                                If Not HSFontList.ContainsKey(strLine(0).Trim) Then
                                    Dim tempAry() As String = New String(1) {}
                                    tempAry(0) = strLine(1)
                                    tempAry(1) = strLine(2)
                                    HSFontList.Add(strLine(0).Trim, tempAry)
                                    tempAry = Nothing
                                End If
                        End Select
                    End If
                End If
            End While
        End Using
    End Sub
    '=================================================================================================================================================================
End Class
