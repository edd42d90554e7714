' Stand-in for the Office shared library (Microsoft.Office.Core): the enums that the suite and the
' host stand-ins use, with Office's values, and the collection the host stand-ins share.
Namespace Microsoft.Office.Core

    ''' <summary>A collection of Office's kind: counted, enumerated, and indexed from 1.</summary>
    Public Class OfficeCollection(Of T)
        Implements IEnumerable(Of T)
        Friend ReadOnly List As New List(Of T)

        Public Sub New()
        End Sub

        Friend Sub New(ByVal items As IEnumerable(Of T))
            List.AddRange(items)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                Return List(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Enum MsoShapeType
        msoAutoShape = 1
        msoGroup = 6
        msoTextEffect = 15
        msoTextBox = 17
        msoCanvas = 20
    End Enum

    Public Enum MsoHyperlinkType
        msoHyperlinkRange = 0
        msoHyperlinkShape = 1
        msoHyperlinkInlineShape = 2
    End Enum

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

    Public Enum MsoTextOrientation
        msoTextOrientationHorizontal = 1
    End Enum

    Public Enum MsoPresetTextEffect
        msoTextEffect1 = 0
    End Enum

End Namespace
