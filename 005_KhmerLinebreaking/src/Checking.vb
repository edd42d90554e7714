''' <summary>
''' Form that Form1 shows while wrapping runs, then closes afterward.
''' </summary>
Public Class Checking

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
