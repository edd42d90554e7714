' When the form loads, it attaches to PowerPoint, picks a word segmentation model from a
' preference file, and rewrites the text of every slide so that a zero-width space follows each
' word, letting PowerPoint break lines between words. Form1_Load drives the whole run: initial
' sets ppapp, then getAlgorithm and checkHeader choose the model stored in worddetector, and only
' after that does getDataFromPP walk the slides. getDataFromPP routes each shape by the start of
' its name to plain sentences, group items or getTableData. Each piece of text is first stripped
' of old zero-width spaces by ClearZeroSpace, then rebuilt and written back by generateWordWrap.
' Every path through Form1_Load, on success or on error, shows a message box and then ends the
' process with End.
Imports PLCErrorWordDetector
Imports System.IO

Public Class Form1

    ' ----------------------------------------------------------------------------------------------------------
    'Description: This automatic word wrapping program will check and insert zero-width space into a text.
    '             The wordwrapping word is based on Unicode Standards.
    'Language   : Visual Basic .Net (VB.Net)
    '---------------------------------------------------------------------------------------------------------- 

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The PowerPoint instance set by initial; getDataFromPP reads the active presentation through
    ''' it, so initial must run first.
    ''' </summary>
    Private ppapp As PowerPoint.Application
    Private pppresent As PowerPoint.Presentation
    ''' <summary>
    ''' slide and shape are also the loop variables of getDataFromPP's For Each loops, so after a
    ''' run they hold the last slide and shape visited.
    ''' </summary>
    Private slide As PowerPoint.Slide
    Private shape As PowerPoint.Shape
    ''' <summary>
    ''' i is the loop counter of ClearZeroSpace; as a form field it is shared rather than local to
    ''' each call.
    ''' </summary>
    Dim i, j As Integer
    ''' <summary>
    ''' Set in Form1_Load to either the bigram or the MMA model; generateWordWrap calls it for every
    ''' piece of text, so it must be set before getDataFromPP runs.
    ''' </summary>
    Private worddetector As ErrorWordDetector
    ''' <summary>
    ''' True selects MMAModel and False selects WordBigramModel; getAlgorithm decides which from the
    ''' preference file.
    ''' </summary>
    Private algoMMA As Boolean
    ''' <summary>
    ''' Progress form, created together with Form1 and shown only while getDataFromPP runs.
    ''' </summary>
    Private frmchecking As New Checking

    '=====================================================================================================================
    ' Function : getDataFromPP()
    ' Purpose  : To collect the information from PowerPoint.
    '=====================================================================================================================
    Private Sub getDataFromPP()
        Try
            ' With no slides the user is told and the process ends, so nothing in the presentation
            ' is changed.
            If ppapp.ActivePresentation.Slides.Count > 0 Then
                For Each slide In ppapp.ActivePresentation.Slides
                    If slide.Shapes.Count > 0 Then
                        For Each shape In slide.Shapes
                            Dim IntLenofSent As Integer
                            Dim shapeName As String
                            With shape
                                shapeName = .Name.ToString
                                ' The shape kind is taken from the first four letters of its name,
                                ' so a renamed shape is routed by its new name. A name shorter
                                ' than four characters names no kind, and the shape is skipped.
                                Select Case Mid(shapeName, 1, 4)
                                    ' For a group holding a table, every cell is handled at once
                                    ' by getTableData and the count is zeroed, so the per-index
                                    ' loop below does nothing for this shape; otherwise each group
                                    ' item counts as one index.
                                    Case "Grou"
                                        If .HasTable Then
                                            getTableData(shape, shapeName)
                                            IntLenofSent = 0
                                            GoTo jump
                                        Else
                                            IntLenofSent = .GroupItems.Count
                                        End If
                                    ' For these kinds each index is one sentence of the shape's
                                    ' text frame; a shape without a text frame keeps a count of
                                    ' zero.
                                    Case "Text", "Oval", "Rect", "Auto"
                                        If .HasTextFrame = Microsoft.Office.Core.MsoTriState.msoTrue Then
                                            IntLenofSent = .TextFrame.TextRange.Sentences.Count
                                        End If
                                    Case Else
                                        IntLenofSent = 0
                                End Select
                            jump:
                                If IntLenofSent > 0 Then
                                    slide.Select()
                                    shape.Select()
                                    For index As Integer = 1 To IntLenofSent
                                        Dim str As String = ""
                                        ' Substring cannot fail here: a positive count only arises
                                        ' for names whose first four letters matched above.
                                        Select Case shapeName.Substring(0, 4)
                                            Case "Grou"
                                                ' A group item is rewritten as a whole rather than
                                                ' sentence by sentence, and only when its own name
                                                ' starts with one of the text kinds.
                                                Dim tmp As String = .GroupItems(index).Name.ToString
                                                If Mid(tmp, 1, 4) = "Text" Or Mid(tmp, 1, 4) = "Oval" Or Mid(tmp, 1, 4) = "Rect" Or Mid(tmp, 1, 4) = "Auto" Then
                                                    str = .GroupItems.Item(index).TextFrame.TextRange.Text
                                                Else
                                                    str = ""
                                                End If
                                            Case "Text", "Oval", "Rect", "Auto"
                                                ' The sentence count was taken before the loop, and
                                                ' each pass rewrites the sentence at this index in
                                                ' place.
                                                str = .TextFrame.TextRange.Sentences.Item(index).Text
                                            Case Else
                                                str = ""
                                        End Select
                                        If Not str = "" Then
                                            ' Old zero-width spaces are removed first, so text
                                            ' already processed by an earlier run is segmented as
                                            ' plain text and gets one fresh set of breaks.
                                            generateWordWrap(shape, ClearZeroSpace(str), shapeName, index)
                                        End If
                                        str = ""
                                    Next
                                End If
                                ' A variable declared with Dim inside a loop body and no
                                ' initializer keeps its value across iterations in VB, so this
                                ' reset stops a shape without a text frame from reusing the
                                ' previous shape's count.
                                IntLenofSent = 0
                            End With
                        Next
                    End If
                Next
            Else
                MsgBox("There is no slide in PowerPoint presentation." + vbCrLf + "Please add some slides and try again!", MsgBoxStyle.Information, "Word Wrapping Tool")
                End
            End If
        Catch ex As Exception
            ' Errors from the helpers arrive here rewrapped with only their message, and the
            ' process ends after the message box.
            MsgBox(ex.Message + vbCrLf + "Exception Source : " + ex.Source, MsgBoxStyle.Critical, "Word Wrapping Tool")
            End
        End Try
    End Sub

    '=====================================================================================================================
    ' Name : generateWordWrap()
    ' Purpose : To insert zero-width space into a sentence of text or a cell of a table
    ' Arguments : 
    '        shape (PowerPoint.Shape) : PPT Shape
    '        str (String) : Text of each sentence or each cell of a table
    '        shapeName (String) : Text's shape name
    '        index (Integer) : Index of a sentence or a cell
    '        IndexofRow (Integer) : Index of a row
    '        IndexofColumn (Integer) : Index of a column
    'Function Return : None
    '=====================================================================================================================
    Private Sub generateWordWrap(ByVal shape As PowerPoint.Shape, ByVal str As String, ByVal shapeName As String, Optional ByVal index As Integer = 0, Optional ByRef IndexofRow As Integer = 1, Optional ByRef IndexofColumn As Integer = 1, Optional ByVal HasTable As Boolean = False)
        Try
            Dim newstr As String = ""
            Dim objColWords As Collection
            ' The detector returns a 1-based Collection of SegWord tokens; the checks below look
            ' for spaces and punctuation as separate tokens.
            objColWords = worddetector.getBestSegmentation(str, KhDictionary.Word700, SEG_METHOD.Default)
            For wordOffset As Integer = 1 To objColWords.Count
                Dim wordSeg As SegWord = CType(objColWords(wordOffset), SegWord)
                Dim word As String = wordSeg.Word
                If (wordOffset < objColWords.Count) Then
                    wordSeg = CType(objColWords(wordOffset + 1), SegWord)
                    Dim nextWord As String = wordSeg.Word
                    If (nextWord = " ") Then
                        newstr = newstr & word & " "
                        wordOffset = wordOffset + 1
                        Continue For
                    ElseIf (nextWord = ":") Then
                        newstr = newstr & word & ":"
                        wordOffset = wordOffset + 1
                        Continue For
                    ElseIf (nextWord = ";") Then
                        newstr = newstr & word & ";"
                        wordOffset = wordOffset + 1
                        Continue For
                    ElseIf (nextWord = "'") Then
                        newstr = newstr & word & "'"
                        wordOffset = wordOffset + 1
                        Continue For
                    ElseIf (nextWord = "\") Then
                        newstr = newstr & word & "\"
                        wordOffset = wordOffset + 1
                        Continue For
                    ElseIf (nextWord = ",") Then
                        newstr = newstr & word & ","
                        wordOffset = wordOffset + 1
                        Continue For
                    ElseIf (nextWord = ".") Then
                        newstr = newstr & word & "."
                        wordOffset = wordOffset + 1
                        Continue For
                    ElseIf (nextWord = "?") Then
                        newstr = newstr & word & "?"
                        wordOffset = wordOffset + 1
                        Continue For
                    ElseIf (nextWord = "!") Then
                        newstr = newstr & word & "!"
                        wordOffset = wordOffset + 1
                        Continue For
                    ElseIf (nextWord = vbCr) Then
                        newstr = newstr & word & vbCr
                        wordOffset = wordOffset + 1
                        Continue For
                    End If
                End If
                ' Every other word, including the last token, gets a zero-width space after it; a
                ' lone space token is passed through as is, since a space already allows a break.
                If (word <> " ") Then
                    newstr = newstr & word & ChrW(8203)
                Else
                    newstr = newstr & word
                End If
            Next

            With shape
                ' The target is chosen the same way as in getDataFromPP: row, column and sentence
                ' index for a table cell, item index for a group item, and sentence index
                ' otherwise.
                Select Case shapeName.Substring(0, 4)
                    Case "Grou"
                        If HasTable Then
                            ' A break mark after the last word is dropped; a final ".", "?" or
                            ' "!" stays.
                            .Table.Cell(IndexofRow, IndexofColumn).Shape.TextFrame.TextRange.Sentences.Item(index).Text = newstr.TrimEnd(ChrW(8203))
                        Else
                            .GroupItems(index).TextFrame.TextRange.Text = newstr
                        End If
                    Case "Text", "Oval", "Rect", "Auto"
                        ' The same trim of a final mark applies here. The group-item branch above
                        ' writes newstr untrimmed, mark included.
                        .TextFrame.TextRange.Sentences.Item(index).Text = newstr.TrimEnd(ChrW(8203))
                End Select
            End With
        Catch ex As Exception
            ' Rethrown with only the message, so the caller's handler shows the text but not the
            ' original exception type.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    '=====================================================================================================================
    ' Name : getTableData()
    ' Purpose : To pickup the data of the table from PowerPoint
    ' Arguments : 
    '        shape (PowerPoint.Shape) : PPT Shape
    '        shapeName (String) : Table's shape name
    'Function Return : None
    '=====================================================================================================================
    Private Sub getTableData(ByVal shape As PowerPoint.Shape, ByVal shapeName As String)
        Try
            Dim str As String
            Dim col, row, subrow As Integer
            With shape
                ' Every cell is visited row by row, and each sentence of a cell is segmented and
                ' written back separately; its sentence number goes to generateWordWrap as index,
                ' together with the row and column that address the cell.
                For row = 1 To .Table.Rows.Count
                    For col = 1 To .Table.Columns.Count
                        If .Table.Cell(row, col).Shape.TextFrame.TextRange.Sentences.Count > 0 Then
                            For subrow = 1 To .Table.Cell(row, col).Shape.TextFrame.TextRange.Sentences.Count
                                str = .Table.Cell(row, col).Shape.TextFrame.TextRange.Sentences.Item(subrow).Text
                                If Not str = "" Then
                                    generateWordWrap(shape, ClearZeroSpace(str), shapeName, subrow, row, col, True)
                                End If
                            Next
                        End If
                    Next
                Next
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    '=====================================================================================================================
    ' Name : ClearZeroSpace()
    ' Purpose : To remove zero-width space character
    ' Arguments : 
    '        str (String) : Text
    'Function Return : Text without zero-width space
    '=====================================================================================================================
    Function ClearZeroSpace(ByRef str As String) As String
        Try
            Dim tmpStr As String
            ' An empty input skips the split and returns tmpStr still unset, that is Nothing;
            ' callers here only pass non-empty text.
            If str <> "" Then
                Dim ResultArray As String() = str.Split(ChrW(8203))
                ' A single piece means no zero-width space was present, and the original string is
                ' returned unchanged. Example: A, zero-width space, B, zero-width space splits
                ' into "A", "B" and "" and joins back to "AB".
                If ResultArray.Length > 1 Then
                    For i = 0 To ResultArray.Length - 1
                        tmpStr = tmpStr & ResultArray(i)
                    Next
                Else
                    Return str
                End If
            End If
            Return tmpStr
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Sub initial()
        Try
            ' Creating PowerPoint.Application through COM and reading ActivePresentation both
            ' happen here; if either fails, for instance when no presentation is open, the same
            ' not-found message is shown and the process ends.
            ppapp = New PowerPoint.Application
            pppresent = ppapp.ActivePresentation
        Catch ex As Exception
            ppapp = Nothing
            MsgBox("Microsoft PowerPoint Application not found!", MsgBoxStyle.Critical, "Word Wrapping Tool")
            End
        End Try
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initial()
        Try
            Dim path As String
            ' GetCurrentDirectory is the process's working directory, which need not be the
            ' executable's folder, so the preference file is looked up relative to wherever the
            ' tool was started.
            path = Directory.GetCurrentDirectory()
            frmchecking.Show()
            ' Lets the checking form paint before the long, blocking run on the UI thread.
            Application.DoEvents()
            algoMMA = getAlgorithm(path + "\Preference\AlgoSetting.dat")
            ' getAlgorithm also returns True when the file is missing or lacks the header, so
            ' MMAModel is the fallback.
            If algoMMA = False Then
                worddetector = New WordBigramModel()
            Else
                worddetector = New MMAModel(KhDictionary.Word700)
            End If
            getDataFromPP()
            frmchecking.Close()
            ' End after this message terminates the process, so the form itself is never left
            ' open.
            MsgBox("The process has been successfully completed.", MsgBoxStyle.Information, "Word Wrapping Tool")
            End
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + "Exception Source : " + ex.Source, MsgBoxStyle.Critical, "Word Wrapping Tool")
            End
        End Try
    End Sub


    '=====================================================================================================================
    ' Name: getAlgorithm
    ' Description: Used to get which algorithm to use
    ' Parameters: fileName (filename to be opened)
    ' Returns: algoMMA (Boolean value), false use UWC, true use MMA
    '=====================================================================================================================
    Private Function getAlgorithm(ByVal filename As String) As Boolean
        Dim stringVal As String = ""
        Dim flag As Boolean = False
        Dim result As String = ""

        Try
            ' Only a file carrying the expected author line is read for a setting; without that
            ' line, or on any error such as a missing file, the MMA model is chosen.
            If (checkHeader(filename) = True) Then
                Dim mySR As StreamReader = File.OpenText(filename)
                stringVal = ""
                ' Reads until the first non-empty line that does not start with "#", or until end
                ' of file. Example: the lines "# Author ...", "# note", "0" give result "0" and
                ' flag True (MMA). A line "1" gives False (bigram), and so does a file with only
                ' comment lines, since an empty result is not "0".
                Do
                    stringVal = mySR.ReadLine
                    If stringVal <> "" AndAlso stringVal.Substring(0, 1) <> "#" Then
                        result = stringVal
                    End If
                Loop While Not stringVal Is Nothing And result = ""
                mySR.Close()

                If (result <> "0") Then
                    flag = False
                Else
                    flag = True
                End If
            Else
                flag = True
            End If
        Catch ex As Exception
            flag = True
        End Try
        Return flag
    End Function

    '=====================================================================================================================
    ' Name: checkHeader
    ' Description: Used to check whether header is exist
    ' Calling functions: getAlgorithm
    ' Parameters: fileName (filename to be opened)
    ' Returns: true/false (Boolean value)
    '=====================================================================================================================
    Function checkHeader(ByVal fileName As String) As Boolean
        Dim stringVal As String = ""
        Try
            Dim mySR As StreamReader = File.OpenText(fileName)
            ' The header may be on any line; the scan stops at the first line equal to it after
            ' trimming, or at end of file when stringVal becomes Nothing.
            Do
                stringVal = mySR.ReadLine
                If stringVal <> Nothing AndAlso stringVal <> "" AndAlso stringVal.Trim = "# Author : PAN Localization Cambodia" Then
                    Exit Do
                End If
            Loop While (Not stringVal Is Nothing)
            mySR.Close()

            ' After the loop stringVal holds either the matching line or Nothing, so repeating the
            ' test tells which of the two ended the scan.
            If stringVal <> Nothing AndAlso stringVal <> "" AndAlso stringVal.Trim = "# Author : PAN Localization Cambodia" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' A missing or unreadable file throws here; getAlgorithm catches that and falls back
            ' to MMA.
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
