' Attaches to an already running Word and gives its active document to a KhmerPhrase, which runs
' its KhmerUnicode pass over headers/footers, then shapes, then each paragraph. Each PhraseChange
' event it raises is handled below and logs the phrase and its font to Phase.txt.
Imports Microsoft.Office.Interop
Imports System.IO

Module Module1
    Private WithEvents obj As KhmerPhrase
    Dim wapp As Word.Application
    Dim wrng As Word.Range
    Dim sw As New StreamWriter("Phase.txt")

    Public Sub main()
        Try
            ' An empty first argument binds to a Word instance that is already running; if none is
            ' running, the exception goes to the Catch.
            wapp = GetObject(, "word.application")
            obj = New KhmerPhrase(wapp.ActiveDocument)

            Dim count As Integer = 1
            Dim dt As DateTime = Now
            wrng = wapp.ActiveDocument.Range

            obj.AccessHeaderFooter(KhmerPhrase.PhraseType.KhmerUnicode)
            obj.AccessShape(KhmerPhrase.PhraseType.KhmerUnicode)

            Dim para As Word.Paragraph
            For Each para In wapp.ActiveDocument.Paragraphs
                Console.WriteLine("Paragraph " & count)
                sw.WriteLine("Paragraph " & count)
                wrng = para.Range
                obj.GetKhmerPhrase(para.Range, KhmerPhrase.PhraseType.KhmerUnicode, "")
                sw.WriteLine("+++++++++++++++++++++")
                count += 1
            Next

            MsgBox(DateDiff(DateInterval.Second, dt, Now))
            obj = Nothing
            wapp = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Closing here flushes the log even when Word access fails.
            sw.Close()
        End Try
    End Sub

    Private Sub obj_PhraseChange() Handles obj.PhraseChange
        ' A phrase "abc" gives the replacement text "(*abc*)".
        obj.ReplaceText = "(*" & obj.PhraseText & "*)"
        sw.WriteLine(">>" & obj.PhraseText & vbTab & obj.PhraseFontName)
    End Sub
End Module
