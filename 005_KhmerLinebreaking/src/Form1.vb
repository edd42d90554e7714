' Attaches to a running Word instance and re-marks Khmer word boundaries with U+200B so Word can
' break lines between words. Form1_Load picks a segmentation model from a preference file, gets
' Word's active document and wraps it in a KhmerPhrase. It then shows the Checking form, runs
' startWrapping and ends the process. startWrapping strips existing U+200B and asks KhmerPhrase
' for phrases. For each phrase, KhmerPhrase raises PhraseChange, and the handler sets ReplaceText
' to the output of WrapPhrase. Any failure shows a message box and ends the process.
Imports PLCErrorWordDetector
Imports BrivoNor
Imports System.IO

Public Class Form1

    ''' <summary>
    ''' Holds the 1-based segment collection from the latest WrapPhrase call.
    ''' </summary>
    Dim result As Collection
    Dim khmerworddetector As ErrorWordDetector
    Dim wapp As Microsoft.Office.Interop.Word.Application
    Dim wdoc As Microsoft.Office.Interop.Word.Document
    Dim wrng As Microsoft.Office.Interop.Word.Range
    Dim MyParagraph As Microsoft.Office.Interop.Word.Paragraph
    ''' <summary>
    ''' True selects MMAModel and False selects WordBigramModel; it is set once in Form1_Load.
    ''' </summary>
    Dim algoMMA As Boolean
    Dim TmpWord As SegWord

    ''' <summary>
    ''' Declared WithEvents so that objWord_PhraseChange receives PhraseChange.
    ''' </summary>
    WithEvents objword As KhmerPhrase
    Dim frmchecking As New Checking()

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(Form1)
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' The path is built from the current directory rather than the executable's folder.
            ' getAlgorithm returns True for a missing or unrecognised file, so MMAModel is the
            ' default.
            algoMMA = getAlgorithm(System.IO.Directory.GetCurrentDirectory & "\Preference\AlgoSetting.dat")
            If algoMMA Then
                khmerworddetector = New MMAModel(KhDictionary.KHOrigin)
            Else
                khmerworddetector = New WordBigramModel
            End If

        Catch ex As Exception
            ' Each End in this method terminates the whole process, so the form is never left
            ' open.
            MsgBox(ex.Message & vbCrLf & "Exception Source : " & ex.Source, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Contoso Lab")
            End
        End Try
        Try
            ' GetObject with no path attaches to an already running Word and throws if none is
            ' running.
            wapp = CType(GetObject(, "Word.Application"), Microsoft.Office.Interop.Word.Application)
        Catch ex As Exception
            MsgBox("Microsoft Word Application not found!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Contoso Lab")
            wapp = Nothing
            End
        End Try
        Try
            ' This throws when Word has no open document, and the Catch below reports it.
            wdoc = wapp.ActiveDocument
            wapp.Visible = True
            objword = New KhmerPhrase(wdoc)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Contoso Lab of Fabrikam Centre")
            wdoc = Nothing
            End
        End Try

        Try
            frmchecking.Show()
            ' Lets the Checking form paint before the long-running, blocking wrap starts.
            Application.DoEvents()
            startWrapping()
            frmchecking.Close()
            MsgBox("The text had already been wrapped...", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Contoso Lab")
            End
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & "Exception Source : " & ex.Source, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Contoso Lab")
            End
        End Try
    End Sub

    Private Sub startWrapping()
        Dim i As Integer
        Try
            ' A non-empty selection limits the work to that range. Otherwise shapes and then every
            ' paragraph of the document are processed.
            If (wapp.Selection.Range.End() - wapp.Selection.Range.Start()) > 0 Then

                ' Old U+200B marks are removed first, so the rewrapped text does not keep stale
                ' breaks beside the new ones.
                NormalizeZeroSpace(wapp.Selection.Range())
                objword.GetKhmerPhrase(wapp.Selection.Range(), KhmerPhrase.PhraseType.KhmerUnicode, "")
            Else
                NormalizeZeroSpace(wdoc.Range)
                objword.AccessShape(KhmerPhrase.PhraseType.KhmerUnicode)

                ' Word's Paragraphs collection is 1-based.
                For i = 1 To wdoc.Paragraphs.Count
                    objword.GetKhmerPhrase(wdoc.Paragraphs(i).Range, KhmerPhrase.PhraseType.KhmerUnicode, "")
                Next
            End If

        Catch ex As Exception
            ' Only the message is carried up to Form1_Load, which displays it.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True (MMA) unless a headed file's first non-comment line differs from "0". A value
    ''' of "1" returns False. A headed file with no data lines also returns False, because ""
    ''' differs from "0". A missing file or any exception returns True.
    ''' </summary>
    Private Function getAlgorithm(ByVal filename As String) As Boolean
        Dim obstream As StreamReader
        Dim strline As String = ""
        Dim r As String = ""
        Try
            If checkHeader(filename) Then
                obstream = File.OpenText(filename)
                strline = ""
                Do
                    strline = obstream.ReadLine()
                    If strline <> "" Then
                        ' Lines starting with "#" are comments, and the first other non-empty line
                        ' is the setting.
                        If strline.Substring(0, 1) <> "#" Then
                            r = strline
                        End If
                    End If

                Loop Until strline Is Nothing Or r <> ""
                obstream.Close()


                If r <> "0" Then
                    Return False
                Else
                    Return True
                End If

            Else
                Return True
            End If
        Catch ex As Exception
            Return True

        End Try

    End Function

    ''' <summary>
    ''' Scans each line for the exact trimmed header text and returns True once it is found. Open or
    ''' read errors are rethrown, which getAlgorithm turns into True.
    ''' </summary>
    Public Function checkHeader(ByVal fileName As String) As Boolean
        Dim obstream As StreamReader
        Dim strline As String = ""

        Try
            obstream = File.OpenText(fileName)

            Do
                strline = obstream.ReadLine()
                ' In VB, Nothing compares equal to "", so this skips both blank lines and end of
                ' file.
                If strline <> Nothing And strline <> "" Then
                    If strline.Trim() = "# Author : ElreRio" Then
                        Exit Do
                    End If
                End If
            Loop Until strline Is Nothing
            obstream.Close()

            ' After the loop, strline is the matching line if Exit Do ran, or Nothing at end of
            ' file. Repeating the test tells the two cases apart.
            If strline <> Nothing And strline <> "" Then
                If strline.Trim() = "# Author : ElreRio" Then
                    Return True
                End If
            End If

            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The parameter is typed Object, so the Find members are late-bound and any Word Range works.
    ''' Every U+200B in the range is deleted.
    ''' </summary>
    Private Sub NormalizeZeroSpace(ByVal wrng As Object)
        Try
            With wrng.Find
                Application.DoEvents()
                .ClearFormatting()
                .Text = ChrW(8203)
                .Replacement.Text = ""
                .Forward = True
                ' wdFindStop keeps the search inside the given range instead of wrapping around
                ' the document.
                .Wrap = Microsoft.Office.Interop.Word.WdFindWrap.wdFindStop
                .Format = True
                .MatchCase = False
                .MatchWholeWord = False
                .MatchWildcards = False
                .MatchSoundsLike = False
                .MatchAllWordForms = False
                .Execute(Replace:=Microsoft.Office.Interop.Word.WdReplace.wdReplaceAll)

            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Setting ReplaceText hands the wrapped text back to KhmerPhrase for the phrase it just
    ''' raised.
    ''' </summary>
    Private Sub objWord_PhraseChange() Handles objword.PhraseChange
        Try
            objword.ReplaceText = WrapPhrase(objword.PhraseText)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Joins segmented words with U+200B so Word can break lines between them, and the last word
    ''' never gets one. A word ending in a Khmer delimiter, digit, punctuation, space, symbol or
    ''' control character first drops the U+200B built just before it, if there is one, so segments
    ''' A, B, "." give A, U+200B, B, ".".
    ''' </summary>
    Private Function WrapPhrase(ByVal WordString As String) As String
        Dim strSentBreak As String = ""
        Dim i As Integer
        Dim w As SegWord
        Dim c As Char
        Try
            ' Each item of the 1-based collection is a SegWord, and only its last character
            ' decides the joining.
            result = khmerworddetector.getBestSegmentation(WordString, KhDictionary.KHOrigin, SEG_METHOD.NORMAL)

            For i = 1 To result.Count
                w = result.Item(i)
                c = w.Word(w.Word.Length - 1)

                ' The final segment never gets a trailing U+200B. Its two branches differ only in
                ' dropping the mark left before it.
                If i = result.Count Then
                    If isKhmerDelimiter(c) Or Char.IsControl(c) Or Char.IsDigit(c) Or _
                    Char.IsNumber(c) Or Char.IsPunctuation(c) Or Char.IsSeparator(c) Or _
                    Char.IsSymbol(c) Or Char.IsWhiteSpace(c) Then

                        If strSentBreak.EndsWith(ChrW(8203), StringComparison.Ordinal) Then
                            strSentBreak = strSentBreak.Remove(strSentBreak.Length - 1) & w.Word
                        Else
                            strSentBreak = strSentBreak & w.Word
                        End If


                    Else
                        strSentBreak = strSentBreak & w.Word
                    End If
                Else
                    If isKhmerDelimiter(c) Or Char.IsControl(c) Or Char.IsDigit(c) Or _
                    Char.IsNumber(c) Or Char.IsPunctuation(c) Or Char.IsSeparator(c) Or _
                    Char.IsSymbol(c) Or Char.IsWhiteSpace(c) Then
                        If strSentBreak.EndsWith(ChrW(8203), StringComparison.Ordinal) Then
                            strSentBreak = strSentBreak.Remove(strSentBreak.Length - 1) & w.Word
                        Else
                            strSentBreak = strSentBreak & w.Word
                        End If

                    Else
                        ' The mark stays only if the next segment is an ordinary word. If that
                        ' segment ends in a delimiter or punctuation, the mark is removed, so no
                        ' break opens before it.
                        strSentBreak = strSentBreak & w.Word & ChrW(8203)
                    End If

                End If

            Next

            Return strSentBreak
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    Private Function isKhmerDelimiter(ByVal ch As Char) As Boolean
        Try
            ' Inclusive range U+17D4 to U+17DB, eight code points.
            If ch >= ChrW(6100) And ch <= ChrW(6107) Then
                Return True
            End If

            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
