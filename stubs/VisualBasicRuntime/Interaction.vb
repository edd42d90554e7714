' Stand-ins for members of Visual Basic's runtime that fail under Mono: GetObject, which has no
' running COM objects to give, and Shell, which splits a command at its first space. A module of
' the global namespace is found before the imported Microsoft.VisualBasic one, so the callers'
' calls stay as they are.
Imports System.IO

Public Module RuntimeStandIns
    ''' <summary>
    ''' With no path, an instance of the class whose ProgId fits Class, made by CreateObject (which
    ''' finds the program's classes by ProgId here); with a path, Visual Basic's own GetObject.
    ''' </summary>
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If PathName = "" Then Return CreateObject([Class])
        Return Interaction.GetObject(PathName, [Class])
    End Function

    ''' <summary>
    ''' Starts a program as Windows does: the program is the quoted path the line starts with, or
    ''' else the first prefix of the line ending at a space, or else the whole line, that names an
    ''' existing file (backslashes are folder separators); the rest are its arguments. Gives the
    ''' process id.
    ''' </summary>
    Public Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus) As Integer
        Dim line As String = PathName.Replace("\"c, Path.DirectorySeparatorChar)
        If line.StartsWith("""") Then
            Dim program As String = line.Substring(1).Split(""""c)(0)
            If File.Exists(program) Then Return Process.Start(program, Mid(line, program.Length + 3).Trim()).Id
        End If
        For Each ending As Integer In Enumerable.Range(1, line.Length).Where(Function(i) i = line.Length OrElse line(i) = " "c)
            If File.Exists(line.Substring(0, ending)) Then
                Return Process.Start(line.Substring(0, ending), line.Substring(ending).Trim()).Id
            End If
        Next
        Throw New FileNotFoundException("File not found.")
    End Function
End Module
