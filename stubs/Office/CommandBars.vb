' Stand-in for Office's command bars (Microsoft.Office.Core), as the hosts' menus and toolbars:
' bars by name, their controls by caption or index, and controls added, found by tag and deleted.
Namespace Microsoft.Office.Core

    Public Enum MsoControlType
        msoControlButton = 1
        msoControlPopup = 10
    End Enum

    Public Enum MsoButtonStyle
        msoButtonCaption = 2
    End Enum

    Public Class CommandBars
        Private ReadOnly Bars As New Dictionary(Of String, CommandBar)

        ''' <summary>A host's bars: "Menu Bar" with these top menus, and the "Standard" toolbar.</summary>
        Friend Sub New(ByVal ParamArray menus As String())
            Bars("Menu Bar") = New CommandBar
            For Each caption As String In menus
                Bars("Menu Bar").Controls.Add(MsoControlType.msoControlPopup).Caption = caption
            Next
            Bars("Standard") = New CommandBar
            For Each caption As String In {"New", "Open", "Save", "Print"}
                Bars("Standard").Controls.Add().Caption = caption
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As String) As CommandBar
            Get
                Return Bars(Index)
            End Get
        End Property
    End Class

    Public Class CommandBar
        Public ReadOnly Property Controls As New CommandBarControls

        ''' <summary>The first control with this tag, in the bar or, when Recursive, in its menus too.</summary>
        Public Function FindControl(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Tag As Object = Nothing, Optional ByVal Visible As Object = Nothing, Optional ByVal Recursive As Object = Nothing) As CommandBarControl
            Return Controls.Find(Tag, CBool(If(Recursive, False)))
        End Function
    End Class

    Public Class CommandBarControls
        Inherits OfficeCollection(Of CommandBarControl)

        ''' <summary>A control by its caption, or by its index.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal Index As Object) As CommandBarControl
            Get
                If TypeOf Index Is String Then Return List.First(Function(c) c.Caption = Index)
                Return List(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>A new button or menu, at the end or before the control at index Before.</summary>
        Public Function Add(Optional ByVal Type As Object = MsoControlType.msoControlButton, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            Dim made As CommandBarControl = If(CType(Type, MsoControlType) = MsoControlType.msoControlPopup, New CommandBarPopup, New CommandBarButton)
            made.Parent = Me
            List.Insert(If(Before Is Nothing, List.Count, CInt(Before) - 1), made)
            Return made
        End Function

        Friend Function Find(ByVal tag As Object, ByVal recursive As Boolean) As CommandBarControl
            For Each control As CommandBarControl In List
                If control.Tag = tag Then Return control
                If recursive AndAlso TypeOf control Is CommandBarPopup Then
                    Dim inner As CommandBarControl = CType(control, CommandBarPopup).Controls.Find(tag, True)
                    If inner IsNot Nothing Then Return inner
                End If
            Next
            Return Nothing
        End Function
    End Class

    Public Class CommandBarControl
        Friend Parent As CommandBarControls
        Public Property Caption As String
        Public Property Tag As String
        Public Property Visible As Boolean

        Public ReadOnly Property Index As Integer
            Get
                Return Parent.List.IndexOf(Me) + 1
            End Get
        End Property

        Public Sub Delete()
            Parent.List.Remove(Me)
        End Sub
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl
        Public Property Style As MsoButtonStyle
        Public Property OnAction As String
        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        ''' <summary>Clicks the button.</summary>
        Public Sub Execute()
            RaiseEvent Click(Me, False)
        End Sub
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl
        Public ReadOnly Property Controls As New CommandBarControls
    End Class

End Namespace
