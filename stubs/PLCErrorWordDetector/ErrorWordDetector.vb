' Replacement for the PLCErrorWordDetector word-segmentation library, which is not in the
' repository and can't be had. It holds only the members the suite calls and hands the
' segmentation itself on to ICU (the ICU4N package), whose dictionary finds Khmer word bounds.
' Every dictionary and method named by a caller uses that same dictionary.
Imports System.Globalization
Imports ICU4N.Text

Public Enum KhDictionary
    XPAN
    Word700
    KHOrigin
End Enum

Public Enum SEG_METHOD
    NORMAL
    HYBRID
    [Default]
End Enum

Public Class SegWord
    Public Property Word As String
End Class

Public MustInherit Class ErrorWordDetector
    ''' <summary>
    ''' The words of the text in order, as SegWord items of a 1-based Collection. Each blank,
    ''' line-break and punctuation character is a segment of its own; runs of letters come as ICU
    ''' gives them.
    ''' </summary>
    Public Function getBestSegmentation(ByVal text As String, ByVal dictionary As KhDictionary, ByVal method As SEG_METHOD) As Collection
        Dim words As New Collection
        Dim breaker As BreakIterator = BreakIterator.GetWordInstance(New CultureInfo("km"))
        breaker.SetText(text)
        Dim start As Integer = breaker.First()
        Dim finish As Integer = breaker.Next()
        Do While finish <> BreakIterator.Done
            For i As Integer = start To finish - 1
                If Char.IsWhiteSpace(text(i)) Or Char.IsControl(text(i)) Or Char.IsPunctuation(text(i)) Then
                    If i > start Then words.Add(New SegWord With {.Word = text.Substring(start, i - start)})
                    words.Add(New SegWord With {.Word = text(i)})
                    start = i + 1
                End If
            Next
            If finish > start Then words.Add(New SegWord With {.Word = text.Substring(start, finish - start)})
            start = finish
            finish = breaker.Next()
        Loop
        Return words
    End Function
End Class

Public Class MMAModel
    Inherits ErrorWordDetector

    Public Sub New(ByVal dictionary As KhDictionary)
    End Sub
End Class

Public Class WordBigramModel
    Inherits ErrorWordDetector
End Class
