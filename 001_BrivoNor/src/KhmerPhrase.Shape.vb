Partial Public Class KhmerPhrase
    ''' <summary>
    ''' Scans the text frame of a shape, or each item of a group, as a nested story.
    ''' </summary>
    Private Sub GetShapeINRange(ByVal kShape As Microsoft.Office.Interop.Word.Shape, ByVal PType As PhraseType)
        If kShape.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
            For Each kItem As Microsoft.Office.Interop.Word.Shape In kShape.GroupItems
                GetShapeINRange(kItem, PType)
            Next
        ElseIf kShape.TextFrame.HasText Then
            GetKhmerPhrase(kShape.TextFrame.TextRange, PType, "SHAPE")
        End If
    End Sub
    ''' <summary>
    ''' The WordArt text an inline shape carries is one phrase, as a hyperlink's display text is.
    ''' </summary>
    Private Sub GetInLShapeINRange(ByVal kInlineShape As Microsoft.Office.Interop.Word.InlineShape, ByVal PType As PhraseType)
        If kInlineShape.TextEffect.Text.Length > 0 Then
            If PType = PhraseType.KhmerASCII And Not HSFontList.ContainsKey(kInlineShape.TextEffect.FontName) Then Exit Sub
            varPhraseText = kInlineShape.TextEffect.Text
            varPhraseFontName = kInlineShape.TextEffect.FontName
            RaiseEvent PhraseChange()
            If varReplaceText <> Nothing Then kInlineShape.TextEffect.Text = varReplaceText
        End If
    End Sub
    ''' <summary>
    ''' Appends the error and the phrase it stopped at to Error.log in the working directory.
    ''' </summary>
    Private Sub SaveError(ByVal strMessage As String, ByVal strContext As String)
        My.Computer.FileSystem.WriteAllText("Error.log", Now & vbTab & strMessage & vbTab & strContext & vbCrLf, True)
    End Sub
End Class
