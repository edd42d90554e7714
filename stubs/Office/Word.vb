' Stand-in for Microsoft Word, which can't be had here: its object model for the members the suite
' calls, with Word's meaning, over documents kept in memory. A document holds stories (the main
' text, whose paragraphs end with their mark vbCr, and the text of each comment, note, header,
' footer and text frame); ranges follow the edits made before or in them, and so do the
' hyperlinks, comment scopes, note references, shape anchors and inline shapes. Documents are
' built with Word's own calls (Documents.Add, Comments.Add, Footnotes.Add, Shapes.AddTextbox ...).
' When STANDIN_WORD_DOCUMENT names a UTF-8 text file (a line a paragraph), Word starts with it
' open and writes every change of its text back to that file.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Word

    Public Enum WdHeaderFooterIndex
        wdHeaderFooterPrimary = 1
        wdHeaderFooterFirstPage = 2
        wdHeaderFooterEvenPages = 3
    End Enum

    Public Enum WdFindWrap
        wdFindStop = 0
        wdFindContinue = 1
        wdFindAsk = 2
    End Enum

    Public Enum WdReplace
        wdReplaceNone = 0
        wdReplaceOne = 1
        wdReplaceAll = 2
    End Enum

    <ProgId("Word.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Documents As New Documents(Me)
        Public ReadOnly Property Selection As New Selection
        Public ReadOnly Property CommandBars As New CommandBars("File", "Edit", "View", "Insert", "Format", "Tools", "Table", "Window", "Help")

        Public Sub New()
            Dim path As String = Environment.GetEnvironmentVariable("STANDIN_WORD_DOCUMENT")
            If path <> "" Then
                Dim doc As Document = Documents.Add()
                doc.Range.Text = String.Join(vbCr, File.ReadAllLines(path)) & vbCr
                doc.Path = path
            End If
        End Sub

        Public ReadOnly Property ActiveDocument As Document
            Get
                If Documents.Count = 0 Then Throw New COMException("This command is not available because no document is open.")
                Return Documents(Documents.Count)
            End Get
        End Property
    End Class

    ''' <summary>A collection of things that belong to one document.</summary>
    Public Class DocumentCollection(Of T)
        Inherits OfficeCollection(Of T)
        Friend Document As Document
    End Class

    Public Class Documents
        Inherits OfficeCollection(Of Document)
        Private ReadOnly App As Application

        Friend Sub New(ByVal app As Application)
            Me.App = app
        End Sub

        Public Function Add() As Document
            Dim doc As New Document With {.Application = App}
            List.Add(doc)
            App.Selection.Span = doc.Range(0, 0)
            Return doc
        End Function
    End Class

    ''' <summary>One run of text with its own positions, and the format of each character.</summary>
    Friend Class Story
        Friend Text As String = ""
        Friend Fonts As New List(Of CharFont)
        Friend ReadOnly Document As Document
        Private ReadOnly Ranges As New List(Of WeakReference(Of Range))
        Private WordStarts As List(Of Integer)

        Friend Sub New(ByVal doc As Document, ByVal text As String)
            Document = doc
            Replace(0, 0, text, Nothing)
        End Sub

        ''' <summary>A new range over the whole story, as Word gives at each read of a story's Range.</summary>
        Friend Function Whole() As Range
            Return New Range(Me, 0, Text.Length)
        End Function

        Friend Sub Follow(ByVal r As Range)
            Ranges.Add(New WeakReference(Of Range)(r))
        End Sub

        ''' <summary>
        ''' Puts text in place of [start, finish). The new characters take the format of the first
        ''' replaced one, or else of the one before; every live range follows the edit, and the
        ''' edited range covers the new text.
        ''' </summary>
        Friend Sub Replace(ByVal start As Integer, ByVal finish As Integer, ByVal value As String, ByVal edited As Range)
            value = If(value, "")
            Dim format As CharFont = If(Fonts.Count = 0, New CharFont, Fonts(Math.Max(0, Math.Min(If(finish > start, start, start - 1), Fonts.Count - 1))))
            Text = Text.Remove(start, finish - start).Insert(start, value)
            Fonts.RemoveRange(start, finish - start)
            Fonts.InsertRange(start, Enumerable.Repeat(format, value.Length))
            WordStarts = Nothing
            Dim delta As Integer = value.Length - (finish - start)
            Ranges.RemoveAll(Function(w) Not w.TryGetTarget(Nothing))
            For Each w In Ranges
                Dim r As Range = Nothing
                If Not w.TryGetTarget(r) OrElse r Is edited Then Continue For
                If r.Start >= finish Then
                    r.Start += delta
                ElseIf r.Start > start Then
                    r.Start = start
                End If
                If r.End > finish OrElse (r.End = finish AndAlso finish > start) Then
                    r.End += delta
                ElseIf r.End > start Then
                    r.End = start + value.Length
                End If
                r.End = Math.Max(r.End, r.Start)
            Next
            If edited IsNot Nothing Then edited.SetRange(start, start + value.Length)
            If Document IsNot Nothing Then Document.Changed(Me)
        End Sub

        ''' <summary>
        ''' Where each word starts, as Word counts them, and the story's end: a run of letters (a
        ''' run of Khmer with no blank in it among them) with the blanks after it, a punctuation
        ''' mark with the blanks after it, a run of blanks, and each control character such as the
        ''' paragraph mark, are a word each.
        ''' </summary>
        Friend Function WordBounds() As List(Of Integer)
            If WordStarts IsNot Nothing Then Return WordStarts
            WordStarts = New List(Of Integer)
            Dim i As Integer = 0
            Do While i < Text.Length
                WordStarts.Add(i)
                Dim first As Char = Text(i)
                i += 1
                If IsLetter(first) Then
                    Do While i < Text.Length AndAlso IsLetter(Text(i))
                        i += 1
                    Loop
                End If
                If Not Char.IsControl(first) Then
                    Do While i < Text.Length AndAlso IsBlank(Text(i))
                        i += 1
                    Loop
                End If
            Loop
            WordStarts.Add(Text.Length)
            Return WordStarts
        End Function

        Private Shared Function IsBlank(ByVal c As Char) As Boolean
            Return Char.IsWhiteSpace(c) AndAlso Not Char.IsControl(c)
        End Function

        Private Shared Function IsLetter(ByVal c As Char) As Boolean
            Return Not (IsBlank(c) OrElse Char.IsControl(c) OrElse Char.IsPunctuation(c) OrElse Char.IsSymbol(c))
        End Function
    End Class

    Friend Class CharFont
        Friend Name As String = "Times New Roman", NameBi As String = "Times New Roman"
        Friend Size As Single = 12, SizeBi As Single = 12

        Friend Function Copy() As CharFont
            Return CType(MemberwiseClone(), CharFont)
        End Function
    End Class

    Public Class Document
        Friend Application As Application
        Friend Path As String
        Friend ReadOnly Main As Story
        Public ReadOnly Property Comments As New Comments With {.Document = Me}
        Public ReadOnly Property Shapes As New Shapes With {.Document = Me}
        Public ReadOnly Property InlineShapes As New InlineShapes With {.Document = Me}
        Public ReadOnly Property Hyperlinks As New Hyperlinks With {.Document = Me}
        Public ReadOnly Property Footnotes As New Notes With {.Document = Me}
        Public ReadOnly Property Endnotes As New Notes With {.Document = Me}
        Public ReadOnly Property Sections As New OfficeCollection(Of Section)

        Friend Sub New()
            Main = New Story(Me, vbCr)
            Sections.List.Add(New Section(Me))
        End Sub

        Public Function Range(Optional ByVal Start As Object = Nothing, Optional ByVal [End] As Object = Nothing) As Range
            Return New Range(Main, If(Start, 0), If([End], Main.Text.Length))
        End Function

        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return New Paragraphs(Me)
            End Get
        End Property

        Friend Sub Changed(ByVal edited As Story)
            If edited Is Main AndAlso Path <> "" Then File.WriteAllLines(Path, Main.Text.TrimEnd(CChar(vbCr)).Split(CChar(vbCr)))
        End Sub
    End Class

    ''' <summary>The paragraphs of the main text, each found anew when it is reached.</summary>
    Public Class Paragraphs
        Implements IEnumerable(Of Paragraph)
        Private ReadOnly Doc As Document

        Friend Sub New(ByVal doc As Document)
            Me.Doc = doc
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Doc.Main.Text.Count(Function(c) c = vbCr)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Paragraph
            Get
                ' No index raises an error in this stub, unlike Word, which raises one for an
                ' index outside 1 to Count. Index 0 or less gives the first paragraph, and Count +
                ' 1 gives an empty range at the end of the main text. For example, with "a" vbCr
                ' "b" vbCr, Item(3) finds start 4, then IndexOf gives -1 + 1 = 0, and SetRange
                ' clamps the span to (4, 4).
                Dim start As Integer = 0
                For i As Integer = 2 To Index
                    start = Doc.Main.Text.IndexOf(vbCr, start) + 1
                Next
                Return New Paragraph With {.Range = Doc.Range(start, Doc.Main.Text.IndexOf(vbCr, start) + 1)}
            End Get
        End Property

        Public Iterator Function GetEnumerator() As IEnumerator(Of Paragraph) Implements IEnumerable(Of Paragraph).GetEnumerator
            Dim i As Integer = 1
            Do While i <= Count
                Yield Item(i)
                i += 1
            Loop
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Paragraph
        Public Property Range As Range
    End Class

    Public Class Section
        Public ReadOnly Property Headers As New HeadersFooters
        Public ReadOnly Property Footers As New HeadersFooters

        Friend Sub New(ByVal doc As Document)
            For Each index As WdHeaderFooterIndex In [Enum].GetValues(GetType(WdHeaderFooterIndex))
                Headers.Items(index) = New HeaderFooter With {.Story = New Story(doc, vbCr)}
                Footers.Items(index) = New HeaderFooter With {.Story = New Story(doc, vbCr)}
            Next
        End Sub
    End Class

    Public Class HeadersFooters
        Friend ReadOnly Items As New Dictionary(Of WdHeaderFooterIndex, HeaderFooter)

        Default Public ReadOnly Property Item(ByVal Index As WdHeaderFooterIndex) As HeaderFooter
            Get
                Return Items(Index)
            End Get
        End Property
    End Class

    ''' <summary>A header or footer, and the base of comments and notes: a story of its own, whose Range covers it all at each read.</summary>
    Public Class HeaderFooter
        Friend Story As Story

        Public ReadOnly Property Range As Range
            Get
                Return Story.Whole()
            End Get
        End Property
    End Class

    Public Class Range
        Friend ReadOnly Story As Story
        Public Property Start As Integer
        Public Property [End] As Integer

        Friend Sub New(ByVal story As Story, ByVal start As Integer, ByVal finish As Integer)
            Me.Story = story
            SetRange(start, finish)
            story.Follow(Me)
        End Sub

        Public Sub SetRange(ByVal Start As Integer, ByVal [End] As Integer)
            Me.Start = Math.Max(0, Math.Min(Start, Story.Text.Length))
            Me.End = Math.Max(Me.Start, Math.Min([End], Story.Text.Length))
        End Sub

        Public Property Text As String
            Get
                Return Story.Text.Substring(Start, [End] - Start)
            End Get
            Set(ByVal value As String)
                Story.Replace(Start, [End], value, Me)
            End Set
        End Property

        Public Sub [Select]()
            Story.Document.Application.Selection.Span = Duplicate()
        End Sub

        ''' <summary>A new range over the same span, which follows the edits on its own.</summary>
        Friend Function Duplicate() As Range
            Return New Range(Story, Start, [End])
        End Function

        Public ReadOnly Property Font As New Font(Me)

        Public ReadOnly Property Find As New Find(Me)

        ''' <summary>
        ''' True when an anchor of the same story lies in this range; a collapsed range or anchor
        ''' counts as the character at its position.
        ''' </summary>
        Friend Function Holds(ByVal anchor As Range) As Boolean
            Return anchor.Story Is Story AndAlso Holds(anchor.Start, anchor.End)
        End Function

        Private Function Holds(ByVal first As Integer, ByVal last As Integer) As Boolean
            Return first < Math.Max([End], Start + 1) AndAlso Math.Max(last, first + 1) > Start
        End Function

        ''' <summary>The whole words that this range touches.</summary>
        Public ReadOnly Property Words As OfficeCollection(Of Range)
            Get
                Dim found As New OfficeCollection(Of Range)
                Dim bounds As List(Of Integer) = Story.WordBounds()
                For i As Integer = 0 To bounds.Count - 2
                    If Holds(bounds(i), bounds(i + 1)) Then found.List.Add(New Range(Story, bounds(i), bounds(i + 1)))
                Next
                Return found
            End Get
        End Property

        Private Function Anchored(Of T, C As {DocumentCollection(Of T), New})(ByVal all As DocumentCollection(Of T), ByVal anchor As Func(Of T, Range)) As C
            Dim found As New C With {.Document = all.Document}
            found.List.AddRange(all.List.Where(Function(x) Holds(anchor(x))))
            Return found
        End Function

        Public ReadOnly Property Comments As Comments
            Get
                Return Anchored(Of Comment, Comments)(Story.Document.Comments, Function(x) x.Scope)
            End Get
        End Property

        Public ReadOnly Property ShapeRange As ShapeRange
            Get
                Return Anchored(Of Shape, ShapeRange)(Story.Document.Shapes, Function(x) x.Anchor)
            End Get
        End Property

        Public ReadOnly Property InlineShapes As InlineShapes
            Get
                Return Anchored(Of InlineShape, InlineShapes)(Story.Document.InlineShapes, Function(x) x.Range)
            End Get
        End Property

        Public ReadOnly Property Hyperlinks As Hyperlinks
            Get
                Return Anchored(Of Hyperlink, Hyperlinks)(Story.Document.Hyperlinks, Function(x) x.Range)
            End Get
        End Property

        Public ReadOnly Property Footnotes As Notes
            Get
                Return Anchored(Of Note, Notes)(Story.Document.Footnotes, Function(x) x.Reference)
            End Get
        End Property

        Public ReadOnly Property Endnotes As Notes
            Get
                Return Anchored(Of Note, Notes)(Story.Document.Endnotes, Function(x) x.Reference)
            End Get
        End Property
    End Class

    Public Class Selection
        Friend Span As Range

        Public ReadOnly Property Range As Range
            Get
                Return Span.Duplicate()
            End Get
        End Property
    End Class

    ''' <summary>The format of a range: read from its first character, set on all of them.</summary>
    Public Class Font
        Private ReadOnly Where As Range

        Friend Sub New(ByVal where As Range)
            Me.Where = where
        End Sub

        ''' <summary>
        ''' Reading a property gives the first character's value even when the range mixes formats,
        ''' unlike Word, which gives an empty name, or wdUndefined (9999999) for a size, when the
        ''' characters differ.
        ''' </summary>
        Private Function First() As CharFont
            Dim fonts As List(Of CharFont) = Where.Story.Fonts
            Return If(fonts.Count = 0, New CharFont, fonts(Math.Min(Where.Start, fonts.Count - 1)))
        End Function

        Private Sub Change(ByVal edit As Action(Of CharFont))
            For i As Integer = Where.Start To Where.End - 1
                Dim format As CharFont = Where.Story.Fonts(i).Copy()
                edit(format)
                Where.Story.Fonts(i) = format
            Next
        End Sub

        Public Property Name As String
            Get
                Return First().Name
            End Get
            Set(ByVal value As String)
                Change(Sub(f) f.Name = value)
            End Set
        End Property

        Public Property NameBi As String
            Get
                Return First().NameBi
            End Get
            Set(ByVal value As String)
                Change(Sub(f) f.NameBi = value)
            End Set
        End Property

        Public Property Size As Single
            Get
                Return First().Size
            End Get
            Set(ByVal value As Single)
                Change(Sub(f) f.Size = value)
            End Set
        End Property

        Public Property SizeBi As Single
            Get
                Return First().SizeBi
            End Get
            Set(ByVal value As Single)
                Change(Sub(f) f.SizeBi = value)
            End Set
        End Property
    End Class

    ''' <summary>Find and replace inside one range; only plain text is matched.</summary>
    Public Class Find
        Private ReadOnly Where As Range
        Public Property Text As String
        Public ReadOnly Property Replacement As New Replacement
        Public Property Forward As Boolean = True
        Public Property Wrap As WdFindWrap
        Public Property Format As Boolean
        Public Property MatchCase As Boolean
        Public Property MatchWholeWord As Boolean
        Public Property MatchWildcards As Boolean
        Public Property MatchSoundsLike As Boolean
        Public Property MatchAllWordForms As Boolean

        Friend Sub New(ByVal where As Range)
            Me.Where = where
        End Sub

        ''' <summary>
        ''' ClearFormatting does nothing in this stub, unlike Word, which removes the formatting
        ''' criteria set on the Find; Format is not read anywhere here either.
        ''' </summary>
        Public Sub ClearFormatting()
        End Sub

        Public Function Execute(Optional ByVal Replace As WdReplace = WdReplace.wdReplaceNone) As Boolean
            Dim found As Boolean = False
            Dim compare As StringComparison = If(MatchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            ' Forward, Wrap, Format, MatchWholeWord, MatchWildcards, MatchSoundsLike and
            ' MatchAllWordForms are not read in this stub, so the search is always a plain ordinal
            ' one from Where.Start that must end by Where.End, unlike Word, which honours those
            ' options.
            Dim at As Integer = Where.Story.Text.IndexOf(Text, Where.Start, compare)
            Do While at >= 0 AndAlso at + Text.Length <= Where.End
                found = True
                ' Where keeps its own span after a hit in this stub, whereas Word's
                ' Range.Find.Execute moves the range onto the text it found.
                If Replace = WdReplace.wdReplaceNone Then Exit Do
                Dim hit As New Range(Where.Story, at, at + Text.Length)
                hit.Text = Replacement.Text
                If Replace = WdReplace.wdReplaceOne Then Exit Do
                at = Where.Story.Text.IndexOf(Text, hit.End, compare)
            Loop
            Return found
        End Function
    End Class

    Public Class Replacement
        Public Property Text As String
    End Class

    Public Class Comments
        Inherits DocumentCollection(Of Comment)

        Public Function Add(ByVal Range As Range, Optional ByVal Text As Object = Nothing) As Comment
            Dim note As New Comment With {.Scope = Range.Duplicate(), .Story = New Story(Document, If(Text, ""))}
            List.Add(note)
            Return note
        End Function
    End Class

    Public Class Comment
        Inherits HeaderFooter
        Public Property Scope As Range
    End Class

    ''' <summary>Footnotes or endnotes: each has a reference mark (ChrW(2)) in the text and a story of its own.</summary>
    Public Class Notes
        Inherits DocumentCollection(Of Note)

        Public Function Add(ByVal Range As Range, Optional ByVal Reference As Object = Nothing, Optional ByVal Text As Object = Nothing) As Note
            Range.Text = ChrW(2)
            Dim note As New Note With {.Reference = Range.Duplicate(), .Story = New Story(Document, If(Text, ""))}
            List.Add(note)
            Return note
        End Function
    End Class

    Public Class Note
        Inherits HeaderFooter
        Public Property Reference As Range
    End Class

    Public Class Hyperlinks
        Inherits DocumentCollection(Of Hyperlink)

        ''' <summary>Anchor is a range, whose text becomes TextToDisplay when given, a Shape or an InlineShape.</summary>
        Public Function Add(ByVal Anchor As Object, Optional ByVal Address As Object = Nothing, Optional ByVal SubAddress As Object = Nothing, Optional ByVal ScreenTip As Object = Nothing, Optional ByVal TextToDisplay As Object = Nothing) As Hyperlink
            Dim link As New Hyperlink
            Dim target As Range
            If TypeOf Anchor Is Shape Then
                link.Type = MsoHyperlinkType.msoHyperlinkShape
                target = CType(Anchor, Shape).Anchor
            ElseIf TypeOf Anchor Is InlineShape Then
                link.Type = MsoHyperlinkType.msoHyperlinkInlineShape
                target = CType(Anchor, InlineShape).Range
            Else
                target = Anchor
            End If
            If link.Type <> MsoHyperlinkType.msoHyperlinkRange Then link.Shape = Anchor
            link.Range = target.Duplicate()
            If TextToDisplay IsNot Nothing Then link.Range.Text = TextToDisplay
            List.Add(link)
            Return link
        End Function
    End Class

    Public Class Hyperlink
        Public Property Range As Range
        Public Property Type As MsoHyperlinkType = MsoHyperlinkType.msoHyperlinkRange
        Public Property Shape As Object

        Public Property TextToDisplay As String
            Get
                Return Range.Text
            End Get
            Set(ByVal value As String)
                Range.Text = value
            End Set
        End Property
    End Class

    Public Class Shapes
        Inherits DocumentCollection(Of Shape)

        Public Function AddTextbox(ByVal Orientation As MsoTextOrientation, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single, Optional ByVal Anchor As Object = Nothing) As Shape
            Dim box As Shape = Place(MsoShapeType.msoTextBox, Anchor)
            box.TextFrame = New TextFrame With {.Story = New Story(Document, "")}
            Return box
        End Function

        Public Function AddTextEffect(ByVal PresetTextEffect As MsoPresetTextEffect, ByVal Text As String, ByVal FontName As String, ByVal FontSize As Single, ByVal FontBold As Integer, ByVal FontItalic As Integer, ByVal Left As Single, ByVal Top As Single, Optional ByVal Anchor As Object = Nothing) As Shape
            Dim art As Shape = Place(MsoShapeType.msoTextEffect, Anchor)
            art.TextEffect = New TextEffectFormat With {.Text = Text, .FontName = FontName}
            Return art
        End Function

        Private Function Place(ByVal type As MsoShapeType, ByVal anchor As Range) As Shape
            Dim at As Integer = If(anchor Is Nothing, 0, anchor.Start)
            Dim made As New Shape With {.Type = type, .Document = Document, .Anchor = New Range(Document.Main, at, at), .Name = type.ToString().Substring(3) & " " & (Document.Shapes.Count + 1)}
            Document.Shapes.List.Add(made)
            Return made
        End Function

        ''' <summary>The shapes with these names, as a ShapeRange that can be grouped.</summary>
        Public Function Range(ByVal Index As Object) As ShapeRange
            Dim found As New ShapeRange With {.Document = Document}
            ' Index must be an array of names here, unlike Word, which also accepts a single name
            ' or an index number. A lone string is walked character by character and an integer
            ' can't be enumerated, so both fail in this stub.
            For Each name As String In Index
                found.List.Add(List.First(Function(s) s.Name = name))
            Next
            Return found
        End Function
    End Class

    Public Class ShapeRange
        Inherits DocumentCollection(Of Shape)

        Public Function Group() As Shape
            Dim whole As New Shape With {.Type = MsoShapeType.msoGroup, .Document = Document, .Anchor = List(0).Anchor, .GroupItems = New OfficeCollection(Of Shape), .Name = "Group " & (Document.Shapes.Count + 1)}
            whole.GroupItems.List.AddRange(List)
            Document.Shapes.List.RemoveAll(Function(s) List.Contains(s))
            Document.Shapes.List.Add(whole)
            Return whole
        End Function
    End Class

    Public Class Shape
        Friend Document As Document
        Public Property Name As String
        Public Property Type As MsoShapeType
        Public Property Anchor As Range
        Public Property TextFrame As New TextFrame
        Public Property TextEffect As New TextEffectFormat
        Public Property GroupItems As OfficeCollection(Of Shape)

        ''' <summary>Puts the shape in the text at its anchor, as one character (ChrW(1)).</summary>
        Public Function ConvertToInlineShape() As InlineShape
            Dim at As New Range(Document.Main, Anchor.Start, Anchor.Start)
            at.Text = ChrW(1)
            Dim inline As New InlineShape With {.Range = at, .TextEffect = TextEffect}
            Document.Shapes.List.Remove(Me)
            Document.InlineShapes.List.Add(inline)
            Return inline
        End Function
    End Class

    Public Class TextFrame
        Friend Story As Story

        Public ReadOnly Property TextRange As Range
            Get
                Return Story?.Whole()
            End Get
        End Property

        Public ReadOnly Property HasText As Boolean
            Get
                ' A shape with no text frame, such as a group or WordArt, gives False here, unlike
                ' Word, which raises an error when the frame's text is asked of such a shape.
                Return Story IsNot Nothing AndAlso Story.Text.Length > 0
            End Get
        End Property
    End Class

    Public Class TextEffectFormat
        Public Property Text As String = ""
        Public Property FontName As String
    End Class

    Public Class InlineShapes
        Inherits DocumentCollection(Of InlineShape)
    End Class

    Public Class InlineShape
        Public Property Range As Range
        Public Property TextEffect As TextEffectFormat
    End Class

End Namespace
