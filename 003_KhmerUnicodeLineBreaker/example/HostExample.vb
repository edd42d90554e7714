' Does an Office host's part for the add-in, on the Word stand-in or, with the argument
' "PowerPoint", the PowerPoint one: connects the add-in, clicks its button on the Standard
' toolbar and shuts the add-in down, printing the toolbar before and after.
Imports Microsoft.Office.Core

Module HostExample
    Sub Main(ByVal args As String())
        Dim host As Object = If(args.FirstOrDefault() = "PowerPoint", New Microsoft.Office.Interop.PowerPoint.Application(), New Microsoft.Office.Interop.Word.Application())
        Dim addIn As New KhmerUnicodeLineBreaker.Connect()
        addIn.OnConnection(host, Extensibility.ext_ConnectMode.ext_cm_Startup, addIn, Nothing)
        PrintStandard(host)
        Dim button As CommandBarButton = host.CommandBars("Standard").FindControl(Tag:="Khmer Line Breaker")
        Console.WriteLine("Clicking " & button.Caption)
        button.Execute()
        addIn.OnBeginShutdown(Nothing)
        PrintStandard(host)
    End Sub

    Sub PrintStandard(ByVal host As Object)
        Dim captions As New List(Of String)
        For Each control As CommandBarControl In host.CommandBars("Standard").Controls
            captions.Add(control.Caption)
        Next
        Console.WriteLine("Standard: " & String.Join(" | ", captions))
    End Sub
End Module
