' Adds a toolbar button to Word or PowerPoint when the add-in connects, and starts a separate
' line-breaking program when the button is clicked. OnConnection checks which host it was given
' and keeps it in the matching typed field. It then has MsOfficeControls remove any old button
' with the same caption before adding a new one to the "Standard" bar. The new button is held in a
' WithEvents field, so its Click runs that host's handler, which starts the matching executable
' from a fixed install folder. OnBeginShutdown removes the button again through MsOfficeControls.
Imports Microsoft.Office.Core
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop.PowerPoint

<GuidAttribute("D2DE3EAC-7DFC-4FC7-94A7-A5F032F3C6F5"), ProgIdAttribute("KhmerUnicodeLineBreaker.Connect")> _
Public Class Connect
    Implements Extensibility.IDTExtensibility2
    Dim applicationObject, addInInstance As Object
    Dim path As String
    Dim RootPath As String
    Dim OrigPath As String
    Dim WrdApp As Microsoft.Office.Interop.Word.Application
    Dim PptApp As Microsoft.Office.Interop.PowerPoint.Application
    ''' <summary>
    ''' These are WithEvents fields so the Click handlers below are wired to them. Only the one
    ''' matching the host is ever set, and the reference must live as long as the add-in for clicks
    ''' to arrive.
    ''' </summary>
    Private WithEvents BtnWrdBreaker As CommandBarButton
    Private WithEvents BtnPptBreaker As CommandBarButton

    Private Sub BtnPptBreaker_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BtnPptBreaker.Click
        ' Takes the drive of the system folder as the root. For "C:\Windows\system32" the split
        ' gives "C:", so the tool folder becomes "C:\Program Files\…\Khmer Unicode Line Breaker".
        RootPath = Environment.SystemDirectory.Split("\"c)(0)
        ' The working directory is switched to the tool's folder so the started program resolves
        ' relative files there. It is set back afterwards so the host keeps its own, also when the
        ' tool can't be started. Shell returns once the process starts, so restoring it at once does
        ' not affect the tool. The tool's path is quoted, so it is taken whole and no shorter prefix
        ' of it is started.
        OrigPath = Environment.CurrentDirectory
        Try
            Environment.CurrentDirectory = RootPath & "\Program Files\TALRITEC Software\Khmer Unicode Line Breaker"
            path = RootPath & "\Program Files\TALRITEC Software\Khmer Unicode Line Breaker"
            Shell("""" & path & "\PowerPointLineBreaker.exe""", AppWinStyle.NormalFocus)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Khmer Line Breaker")
        Finally
            Environment.CurrentDirectory = OrigPath
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as the PowerPoint handler but starts the Word tool, and again
    ''' restores the working directory in Finally.
    ''' </summary>
    Private Sub BtnWrdBreaker_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BtnWrdBreaker.Click
        RootPath = Environment.SystemDirectory.Split("\"c)(0)
        OrigPath = Environment.CurrentDirectory
        Try
            Environment.CurrentDirectory = RootPath & "\Program Files\TALRITEC Software\Khmer Unicode Line Breaker"
            path = RootPath & "\Program Files\TALRITEC Software\Khmer Unicode Line Breaker"


            Shell("""" & path & "\wordLineBreaker.exe""", AppWinStyle.NormalFocus)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Khmer Line Breaker")
        Finally
            Environment.CurrentDirectory = OrigPath
        End Try
    End Sub



    ''' <summary>
    ''' Uses the typed host field that matches the connected application and deletes the button by
    ''' its caption, which MsOfficeControls matches against the Tag it set. Any other host is left
    ''' alone.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
        If TypeOf applicationObject Is Microsoft.Office.Interop.Word.Application Then
            Dim myMsOfficeControls As New MsOfficeControls(WrdApp)
            myMsOfficeControls.DelButton("Standard", "Khmer Line Breaker")
        ElseIf TypeOf applicationObject Is Microsoft.Office.Interop.PowerPoint.Application Then
            Dim myMsOfficeControls As New MsOfficeControls(PptApp)
            myMsOfficeControls.DelButton("Standard", "Khmer Line Breaker")
        End If
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

    End Sub

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
    End Sub

    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
    End Sub

    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        applicationObject = application
        addInInstance = addInInst
        If TypeOf applicationObject Is Microsoft.Office.Interop.Word.Application Then
            WrdApp = applicationObject
            Dim MyMsOfficeControls As New MsOfficeControls(WrdApp)
            ' Deletes any leftover button with the same caption first, so reconnecting does not
            ' stack a second copy on the bar.
            MyMsOfficeControls.DelButton("Standard", "Khmer Line Breaker")
            ' The "!<ProgId>" OnAction form tells Office to load this COM add-in when the button
            ' is pressed, so it must match the ProgId in the class attribute.
            BtnWrdBreaker = MyMsOfficeControls.AddButtonInToolBar("Standard", "Khmer Line Breaker", "!<KhmerUnicodeLineBreaker.Connect>")
        ElseIf TypeOf applicationObject Is Microsoft.Office.Interop.PowerPoint.Application Then
            PptApp = applicationObject
            Dim MyMsOfficeControls As New MsOfficeControls(PptApp)
            MyMsOfficeControls.DelButton("Standard", "Khmer Line Breaker")
            BtnPptBreaker = MyMsOfficeControls.AddButtonInToolBar("Standard", "Khmer Line Breaker", "!<KhmerUnicodeLineBreaker.Connect>")
        End If
    End Sub

End Class
