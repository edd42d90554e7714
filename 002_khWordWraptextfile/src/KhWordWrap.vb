' Implements a form that inserts zero-width spaces (U+200B) between the words of a text file so
' that editors can wrap lines at word boundaries. On load it reads a preference file to pick a
' segmentation model, which is then kept in a shared field. The browse and save buttons fill the
' input and output path boxes. The wrap button reads the input, asks that model for a
' segmentation, rebuilds the text with separators and writes it to the output path.
Imports System.IO
Imports PLCErrorWordDetector

Public Class KhWordWrap

    ''' <summary>
    ''' Segmenter chosen at load time; the wrap button calls it, so it must be set before any wrap
    ''' runs.
    ''' </summary>
    Public khmerworddetector As ErrorWordDetector
    ''' <summary>
    ''' True selects the MMAModel segmenter, False selects WordBigramModel.
    ''' </summary>
    Dim algoMMA As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub KhWordWrap_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The settings path is relative to the process's current directory, not the
            ' executable's folder, so launching from elsewhere changes which file is read.
            Dim currentDirectory As String = Directory.GetCurrentDirectory()
            Dim filename As String = currentDirectory & "\Preference\" & "AlgoSetting.dat"
            algoMMA = getAlgorithm(filename)
            If algoMMA = False Then
                khmerworddetector = New WordBigramModel()
            Else
                khmerworddetector = New MMAModel(KhDictionary.XPAN)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Wordwise Text Lab")
            End
        End Try
    End Sub

    ''' <summary>
    ''' Returns True (MMA) when the file lacks the header or reading fails; otherwise it reads the
    ''' first line that is not a comment. A value of "0" gives True, and any other value gives
    ''' False. If no such line exists, the value stays empty, which is not "0", so the result is
    ''' False.
    ''' </summary>
    Private Function getAlgorithm(ByVal filename As String) As Boolean
        Dim textline As String = ""
        Dim AlgoSetting As String = ""
        Try
            If checkHeader(filename) Then
                Dim strReader As StreamReader = File.OpenText(filename)
                textline = ""

                Do
                    'Read the first line of text
                    textline = strReader.ReadLine()
                    'If string is not empty then
                    If textline <> "" AndAlso Not textline.Substring(0, 1) = "#" Then
                        AlgoSetting = textline
                    End If
                Loop Until textline Is Nothing Or AlgoSetting <> ""
                strReader.Close()
                If AlgoSetting <> "0" Then Return False
                Return True
            Else
                Return True
            End If
        Catch ex As Exception
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Scans every line until one, once trimmed, equals the fixed author header; returns True only
    ''' if such a line was found. Errors are rethrown with the message only, and getAlgorithm turns
    ''' them into True.
    ''' </summary>
    Public Function checkHeader(ByVal fileName As String) As Boolean
        Dim textline As String = ""
        Try
            Dim strReader As StreamReader = File.OpenText(fileName)
            Do
                textline = strReader.ReadLine()
                'If string is not empty then 
                If textline <> Nothing Then
                    If textline <> "" Then
                        If textline.Trim() = "# Author : ElreRio" Then
                            Exit Do
                        End If
                    End If
                End If
            Loop Until textline Is Nothing
            strReader.Close()
            If textline <> Nothing Then
                If textline <> "" Then
                    If textline.Trim() = "# Author : ElreRio" Then
                        Return True
                    End If
                End If
            End If
            Return False
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function


    Private Sub bntQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntQuit.Click
        Me.Close()
    End Sub

    Private Sub bntBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntBrowse.Click
        Dim file As String = "" 'output from browse
        Try
            Dim currentdirectory As String
            currentdirectory = tbInputFile.Text
            Dim chars As Char() = currentdirectory.ToCharArray
            If tbInputFile.Text <> "" Then
                ' The path is used as the start folder only if it looks like a drive path such as
                ' "C:\...", with a colon as its second character.
                If chars.Length > 1 AndAlso chars(1) = ":" Then
                    OpenFileDialog2.InitialDirectory = currentdirectory
                End If
            End If
            OpenFileDialog2.Filter = "txt files (*.txt)|*.txt"
            If OpenFileDialog2.ShowDialog = Windows.Forms.DialogResult.OK Then
                tbInputFile.Text = OpenFileDialog2.FileName
                ' Builds the output name beside the input file, e.g. "C:\in\doc.txt" becomes
                ' "C:\in\doc(wrapped).txt".
                file = getPathWithoutExtension(OpenFileDialog2.FileName)
                file &= "(wrapped).txt"
                tbOutputfile.Text = file
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Wordwise Text Lab")
            End
        End Try
    End Sub

    Private Sub bntSaveto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntSaveto.Click
        Dim curDirectory As String
        Try
            SaveFileDialog1.Filter = "txt files (*.txt)|*.txt"
            If tbOutputfile.Text <> "" Then
                curDirectory = tbOutputfile.Text
                SaveFileDialog1.InitialDirectory = tbOutputfile.Text
            End If
            ' On Cancel, the box gets back the text it had before the dialog opened.
            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                tbOutputfile.Text = curDirectory
                Exit Sub
            End If
            tbOutputfile.Text = SaveFileDialog1.FileName
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Wordwise Text Lab")
            End
        End Try
    End Sub

    Private Sub bntWraptext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntWraptext.Click
        Dim segObjList As Collection
        Dim oneSegWord As SegWord
        Dim currWord As String
        Dim i As Integer
        Dim wrapper As String

        Try
            lbProcessing.Text = "Processing..."
            Dim time As Date = Now
            ' Existing zero-width spaces are removed first, so rewrapping an already wrapped file
            ' does not double the separators.
            Dim input As String = getFileContent(tbInputFile.Text).Replace(ChrW(&H200B), "")
            segObjList = khmerworddetector.getBestSegmentation(input, KhDictionary.XPAN, SEG_METHOD.HYBRID)
            ' The Collection is 1-based. The loop also advances i itself when it consumes a
            ' following space or CR together with the current word.
            For i = 1 To segObjList.Count
                oneSegWord = CType(segObjList(i), SegWord)
                currWord = oneSegWord.Word
                If i < segObjList.Count Then
                    oneSegWord = CType(segObjList(i + 1), SegWord)
                    Dim nextword As String = oneSegWord.Word
                    ' A word followed by a space or CR keeps that character instead of getting a
                    ' separator. For tokens "A","B"," ","C" the output is "A"+U+200B, then "B ",
                    ' then "C"+U+200B.
                    If nextword = " " Then
                        wrapper += currWord + " "
                        i = i + 1
                        Continue For
                    Else
                        If nextword = vbCr Then
                            wrapper += currWord + vbCr
                            i = i + 1
                            Continue For
                        End If
                    End If
                End If
                ' A space token that reaches here, for example one following another space, is
                ' copied without a separator after it.
                If currWord <> " " Then
                    wrapper += currWord & ChrW(&H200B)
                Else
                    wrapper += currWord
                End If
            Next
            writeToFile(tbOutputfile.Text, wrapper)
            lbProcessing.Text = ""
            MsgBox("The process has been successfully completed.", MsgBoxStyle.Information, "Wordwise Text Lab")
            segObjList = Nothing
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Wordwise Text Lab")
        End Try

    End Sub

    Private Function getFileContent(ByVal fileName As String) As String
        Dim content As String = ""
        Try

            ' The file is opened twice; the content actually comes from the second reader, which
            ' decodes with the system's default ANSI code page.
            Dim sr As StreamReader = File.OpenText(fileName)
            Dim fileReader As StreamReader
            Dim encoding As System.Text.Encoding = System.Text.Encoding.Default
            fileReader = New StreamReader(fileName, encoding)
            content = fileReader.ReadToEnd
            sr.Close()
            fileReader.Close()
        Catch ex As Exception When Not File.Exists(fileName)
            Throw (New Exception("The source file does not exist.."))
        End Try
        Return content
    End Function

    Private Sub writeToFile(ByVal fileWrite As String, ByVal output As String)
        Try
            ' StreamWriter overwrites any existing file at the output path and writes UTF-8.
            Dim sw As StreamWriter = New StreamWriter(fileWrite)
            sw.Write(output)
            sw.Close()
        Catch ex As Exception
            Throw (New Exception("The source file does not exist.."))
        End Try
    End Sub

    Private Function checkFilesExist() As Boolean
        If OpenFileDialog2.CheckFileExists = False Then
            MsgBox("File does not exists.Please insert text file document and try again!")
            Return False
        End If
        If SaveFileDialog1.CheckFileExists = False Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Splits on every dot and rejoins all pieces but the last, so "a.b.txt" becomes "a.b". A name
    ''' with no dot is returned unchanged.
    ''' </summary>
    Private Function getPathWithoutExtension(ByVal filename As String) As String
        Dim charseparator As Char() = {"."c}
        Dim namesArray As String() = Nothing
        Dim i As Integer
        Dim readinprogress As String
        Try
            namesArray = filename.Split(charseparator)
            If namesArray.Length = 1 Then Return namesArray(0)
            For i = 0 To namesArray.Length - 2
                readinprogress &= namesArray(i) & "."
            Next
            ' Removes the trailing dot that the join loop appends after the last kept piece.
            readinprogress = readinprogress.Remove(readinprogress.Length - 1, 1)
            Return readinprogress
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Wordwise Text Lab")
        End Try
    End Function

End Class
