' Stand-in for Microsoft PowerPoint, which can't be had here: its object model for the members the
' suite calls, with PowerPoint's meaning. When STANDIN_POWERPOINT_PRESENTATION names an XML file,
' PowerPoint starts with it open and writes every change back to it. The file in its plainest form:
'   <presentation>
'     <slide>
'       <shape name="TextBox 1">text; a line a paragraph</shape>
'       <shape name="Group 2"><shape name="TextBox 3">text</shape></shape>
'       <shape name="Group 4"><table><row><cell>text</cell></row></table></shape>
'     </slide>
'   </presentation>
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Linq
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    <ProgId("PowerPoint.Application")>
    Public Class Application
        Private ReadOnly Open As Presentation
        Public ReadOnly Property CommandBars As New CommandBars("File", "Edit", "View", "Insert", "Format", "Tools", "Slide Show", "Window", "Help")

        Public Sub New()
            Dim path As String = Environment.GetEnvironmentVariable("STANDIN_POWERPOINT_PRESENTATION")
            If path <> "" Then Open = New Presentation(path)
        End Sub

        Public ReadOnly Property ActivePresentation As Presentation
            Get
                If Open Is Nothing Then Throw New COMException("No presentation is open.")
                Return Open
            End Get
        End Property
    End Class

    Public Class Presentation
        Friend ReadOnly File As XDocument
        Private ReadOnly Path As String
        Public ReadOnly Property Slides As New OfficeCollection(Of Slide)

        Friend Sub New(ByVal path As String)
            Me.Path = path
            File = XDocument.Load(path, LoadOptions.PreserveWhitespace)
            For Each slide As XElement In File.Root.Elements("slide")
                Slides.List.Add(New Slide(Me, slide))
            Next
        End Sub

        Friend Sub Changed()
            File.Save(Path)
        End Sub
    End Class

    Public Class Slide
        Public ReadOnly Property Shapes As New OfficeCollection(Of Shape)

        Friend Sub New(ByVal show As Presentation, ByVal slide As XElement)
            For Each shape As XElement In slide.Elements("shape")
                Shapes.List.Add(New Shape(show, shape))
            Next
        End Sub

        ''' <summary>
        ''' Select does nothing in this stub, unlike PowerPoint, which selects the slide.
        ''' </summary>
        Public Sub [Select]()
        End Sub
    End Class

    ''' <summary>A named shape: a text holder, a group of shapes, or a group holding a table.</summary>
    Public Class Shape
        Friend ReadOnly Show As Presentation
        Friend ReadOnly Element As XElement

        Friend Sub New(ByVal show As Presentation, ByVal element As XElement)
            Me.Show = show
            Me.Element = element
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return CStr(Element.Attribute("name"))
            End Get
        End Property

        Public ReadOnly Property HasTable As MsoTriState
            Get
                Return If(Element.Element("table") Is Nothing, MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property

        Public ReadOnly Property HasTextFrame As MsoTriState
            Get
                Return If(Element.HasElements, MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property

        Public ReadOnly Property TextFrame As New TextFrame(Me)

        Public ReadOnly Property GroupItems As OfficeCollection(Of Shape)
            Get
                ' For a shape that is not a group, this gives an empty collection in this stub,
                ' unlike PowerPoint, which raises an error when GroupItems is read on such a
                ' shape.
                Return New OfficeCollection(Of Shape)(Element.Elements("shape").Select(Function(e) New Shape(Show, e)))
            End Get
        End Property

        Public ReadOnly Property Table As New Table(Me)

        ''' <summary>
        ''' Select does nothing in this stub, unlike PowerPoint, which selects the shape.
        ''' </summary>
        Public Sub [Select]()
        End Sub
    End Class

    Public Class Table
        Private ReadOnly Owner As Shape

        Friend Sub New(ByVal owner As Shape)
            Me.Owner = owner
        End Sub

        Private ReadOnly Property Grid As List(Of List(Of XElement))
            Get
                Return Owner.Element.Element("table").Elements("row").Select(Function(r) r.Elements("cell").ToList()).ToList()
            End Get
        End Property

        Public ReadOnly Property Rows As OfficeCollection(Of Object)
            Get
                Return New OfficeCollection(Of Object)(Grid)
            End Get
        End Property

        Public ReadOnly Property Columns As OfficeCollection(Of Object)
            Get
                Return New OfficeCollection(Of Object)(Grid.First())
            End Get
        End Property

        Public Function Cell(ByVal Row As Integer, ByVal Column As Integer) As Cell
            Return New Cell With {.Shape = New Shape(Owner.Show, Grid(Row - 1)(Column - 1))}
        End Function
    End Class

    Public Class Cell
        Public Property Shape As Shape
    End Class

    Public Class TextFrame
        Private ReadOnly Owner As Shape

        Friend Sub New(ByVal owner As Shape)
            Me.Owner = owner
        End Sub

        Public ReadOnly Property TextRange As TextRange
            Get
                Return New TextRange(Owner, 0, Owner.Element.Value.Length)
            End Get
        End Property
    End Class

    ''' <summary>A span of a shape's text, whose paragraphs are broken by vbCr.</summary>
    Public Class TextRange
        Private ReadOnly Owner As Shape
        Private ReadOnly Start As Integer
        Private Length As Integer

        Friend Sub New(ByVal owner As Shape, ByVal start As Integer, ByVal length As Integer)
            Me.Owner = owner
            Me.Start = start
            Me.Length = length
        End Sub

        Public Property Text As String
            Get
                Return Owner.Element.Value.Substring(Start, Length).Replace(vbLf, vbCr)
            End Get
            Set(ByVal value As String)
                Owner.Element.Value = Owner.Element.Value.Remove(Start, Length).Insert(Start, value.Replace(vbCr, vbLf))
                Length = value.Length
                Owner.Show.Changed()
            End Set
        End Property

        ''' <summary>
        ''' Each sentence runs from its first non-blank character through ".", "!", "?" or "។", or
        ''' else to the end of its paragraph; the blanks and paragraph breaks after it are left out.
        ''' </summary>
        Public ReadOnly Property Sentences As OfficeCollection(Of TextRange)
            Get
                Dim found As New OfficeCollection(Of TextRange)
                Dim text As String = Me.Text
                Dim i As Integer = 0
                Do
                    Do While i < text.Length AndAlso Char.IsWhiteSpace(text(i))
                        i += 1
                    Loop
                    If i = text.Length Then Return found
                    Dim first As Integer = i
                    Do While i < text.Length AndAlso text(i) <> vbCr AndAlso Not ".!?។".Contains(text(i))
                        i += 1
                    Loop
                    If i < text.Length AndAlso text(i) <> vbCr Then i += 1
                    found.List.Add(New TextRange(Owner, Start + first, text.Substring(first, i - first).TrimEnd().Length))
                Loop
            End Get
        End Property
    End Class

End Namespace
