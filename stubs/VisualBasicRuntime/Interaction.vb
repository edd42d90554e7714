' Stand-in for Visual Basic's GetObject, which fails for every class under Mono because there
' are no running COM objects. A module of the global namespace is found before the imported
' Microsoft.VisualBasic one, so the callers' GetObject calls stay as they are.
Public Module RuntimeStandIns
    ''' <summary>
    ''' With no path, an instance of the class whose ProgId fits Class, made by CreateObject (which
    ''' finds the program's classes by ProgId here); with a path, Visual Basic's own GetObject.
    ''' </summary>
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If PathName = "" Then Return CreateObject([Class])
        Return Interaction.GetObject(PathName, [Class])
    End Function
End Module
