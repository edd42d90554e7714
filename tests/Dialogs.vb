Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Answers the modal windows (message boxes) that an action opens, so that none hangs a test,
''' and gives back what each of them said.
''' </summary>
Module Dialogs
    Function Answered(ByVal action As Action) As List(Of String)
        Dim said As New List(Of String)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If open.Modal Then
                                           said.Add(open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(open))
                                           open.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return said
    End Function
End Module
