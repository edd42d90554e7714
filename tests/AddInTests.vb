Imports System.IO
Imports Extensibility
Imports KhmerUnicodeLineBreaker
Imports Microsoft.Office.Core
Imports Xunit

''' <summary>
''' Drives the add-in's Connect class and MsOfficeControls against Word and PowerPoint Application
''' objects made in-process. Each test makes its own host, so the Standard bar it checks starts as
''' New, Open, Save and Print.
''' </summary>
Public Class AddInTests
    ''' <summary>
    ''' The tool folder is rooted with forward slashes so it is an absolute path here. The click
    ''' test compares it with the text pwd writes, so it must hold no trailing slash.
    ''' </summary>
    Private Const Tools As String = "/Program Files/TALRITEC Software/Khmer Unicode Line Breaker"

    ''' <summary>
    ''' Captions come out in bar order, so an assert on this array checks both which controls exist
    ''' and where they stand.
    ''' </summary>
    Private Shared Function Captions(ByVal controls As CommandBarControls) As String()
        Return controls.Select(Function(c) c.Caption).ToArray()
    End Function

    ''' <summary>
    ''' Makes a host of the given type and connects the add-in to it as at startup. The add-in
    ''' itself is passed as the AddInInst argument. The host is returned late-bound so tests can
    ''' reach CommandBars by name.
    ''' </summary>
    Private Shared Function Connected(ByVal host As Type, ByVal addIn As Connect) As Object
        Dim app As Object = Activator.CreateInstance(host)
        addIn.OnConnection(app, ext_ConnectMode.ext_cm_Startup, addIn, Nothing)
        Return app
    End Function

    <Theory>
    <InlineData(GetType(Microsoft.Office.Interop.Word.Application))>
    <InlineData(GetType(Microsoft.Office.Interop.PowerPoint.Application))>
    Public Sub ConnectingTwiceLeavesOneButtonAndShutdownRemovesIt(ByVal host As Type)
        Dim addIn As New Connect()
        Dim app As Object = Connected(host, addIn)
        ' A second connection, after startup, must not add a second button. The caption assert
        ' below shows exactly one Khmer Line Breaker button, after Print.
        addIn.OnConnection(app, ext_ConnectMode.ext_cm_AfterStartup, addIn, Nothing)
        Assert.Equal({"New", "Open", "Save", "Print", "Khmer Line Breaker"}, Captions(app.CommandBars("Standard").Controls))
        ' An OnAction of the form "!<ProgId>" sends the click back to the Connect class.
        Assert.Equal("!<KhmerUnicodeLineBreaker.Connect>", app.CommandBars("Standard").Controls("Khmer Line Breaker").OnAction)
        ' Shutdown takes away only the add-in's button and leaves the host's four standard
        ' controls.
        addIn.OnBeginShutdown(Nothing)
        Assert.Equal({"New", "Open", "Save", "Print"}, Captions(app.CommandBars("Standard").Controls))
    End Sub

    ''' <summary>The tool is replaced for the click by a script that notes the folder it runs in.</summary>
    <Theory>
    <InlineData(GetType(Microsoft.Office.Interop.Word.Application), "wordLineBreaker.exe")>
    <InlineData(GetType(Microsoft.Office.Interop.PowerPoint.Application), "PowerPointLineBreaker.exe")>
    Public Sub ClickStartsTheToolInItsFolder(ByVal host As Type, ByVal tool As String)
        ' The real tool, if present, is moved aside to ".kept" while a script takes its name. The
        ' Finally block puts it back.
        Dim program As String = Path.Combine(Tools, tool)
        Directory.CreateDirectory(Tools)
        If File.Exists(program) Then File.Move(program, program & ".kept")
        Try
            ' The script writes its working directory to its own path plus ".ran". That file is
            ' how the test learns where the add-in started the tool.
            File.WriteAllText(program, "#!/bin/sh" & vbLf & "pwd > ""$0.ran""" & vbLf)
            ' The script must be executable to be started as a program. WaitForExit makes sure the
            ' bit is set before the click.
            Process.Start("chmod", "+x """ & program & """").WaitForExit()
            Dim here As String = Environment.CurrentDirectory
            Dim app As Object = Connected(host, New Connect())
            ' Execute runs the button's click. Answered closes any message box, so an empty list
            ' means the click opened none.
            Assert.Empty(Answered(Sub() CType(app.CommandBars("Standard").FindControl(Tag:="Khmer Line Breaker"), CommandBarButton).Execute()))
            ' Starting the tool in its own folder must leave the test's current directory
            ' unchanged.
            Assert.Equal(here, Environment.CurrentDirectory)
            Dim waited As Integer = 0
            ' The tool runs as a separate process, so this polls for at most about 10 s (101
            ' sleeps of 100 ms). It waits for content and not only for the file, because the shell
            ' creates the file before pwd writes to it.
            Do Until File.Exists(program & ".ran") AndAlso New FileInfo(program & ".ran").Length > 0 OrElse waited > 100
                Threading.Thread.Sleep(100)
                waited += 1
            Loop
            Assert.Equal(Tools, File.ReadAllText(program & ".ran").Trim())
        Finally
            ' The script and its output are deleted first, because File.Move fails when the target
            ' already exists.
            File.Delete(program & ".ran")
            File.Delete(program)
            If File.Exists(program & ".kept") Then File.Move(program & ".kept", program)
        End Try
    End Sub

    <Fact>
    Public Sub MenusSubMenusAndButtonsAreAddedAndRemovedByTag()
        Dim app As New Microsoft.Office.Interop.Word.Application()
        Dim office As New MsOfficeControls(app)
        Dim menuBar As CommandBarControls = app.CommandBars("Menu Bar").Controls
        ' AddMenu with a caption inserts before that menu, and with a number inserts at that
        ' position. The next assert shows one copy before Help and one first.
        Dim menu As CommandBarPopup = office.AddMenu("Help", "&Khmer Tools (TALRITEC)")
        Dim first As CommandBarPopup = office.AddMenu(1, "&Khmer Tools (TALRITEC)")
        Assert.Equal({"&Khmer Tools (TALRITEC)", "File", "Edit", "View", "Insert", "Format", "Tools", "Table", "Window", "&Khmer Tools (TALRITEC)", "Help"}, Captions(menuBar))
        ' Each AddButtonInMenu form appends in call order: with an action, without one, and with a
        ' control type plus action.
        office.AddButtonInMenu(menu, "Wrap", "!<Action>")
        office.AddButtonInMenu(menu, "About")
        office.AddButtonInMenu(menu, "More", MsoControlType.msoControlButton, "!<More>")
        office.AddSubMenu(menu, "Fonts")
        Assert.Equal({"Wrap", "About", "More", "Fonts"}, Captions(menu.Controls))
        Assert.Equal("!<Action>", CType(menu.Controls("Wrap"), CommandBarButton).OnAction)
        ' The button is added and then deleted by its tag, so the Standard bar ends as it began.
        office.AddButtonInToolBar("Standard", "Go")
        office.DelButton("Standard", "Go")
        ' Two menus share this caption. Calling DelMenu twice and then finding none holds whether
        ' a call removes one match or all of them, and a call that finds no match must not throw.
        office.DelMenu("Menu Bar", "&Khmer Tools (TALRITEC)")
        office.DelMenu("Menu Bar", "&Khmer Tools (TALRITEC)")
        Assert.Equal({"New", "Open", "Save", "Print"}, Captions(app.CommandBars("Standard").Controls))
        Assert.DoesNotContain("&Khmer Tools (TALRITEC)", Captions(menuBar))
    End Sub
End Class
