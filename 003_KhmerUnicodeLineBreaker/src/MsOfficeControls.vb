' Wraps a late-bound Office host object and creates or removes command-bar menus and buttons on it
' by name. The host comes either from the one-argument constructor or from SetApplicationObject.
' Every other member dereferences it, so one of these must run first. Each control added is
' temporary, and all but AddSubMenu copy their Caption into Tag. DelMenu and DelButton search by
' Tag, so they can only find controls whose Tag equals the caption passed.
Imports Office = Microsoft.Office.Core

Public Class MsOfficeControls

    ''' <summary>
    ''' Declared as Object so calls on it resolve at run time and the same code serves both Word and
    ''' PowerPoint.
    ''' </summary>
    Private ObjApp As Object
    WriteOnly Property SetApplicationObject() As Object
        Set(ByVal RefApp As Object)
            ObjApp = RefApp
        End Set
    End Property
    Sub DelMenu(ByVal ComBarCtrlName As String, ByVal CtrlName As String)
        Dim oCtrl As Office.CommandBarControl
        ' FindControl's third argument is the Tag. It returns the first match or Nothing, so each
        ' call removes at most one control.
        oCtrl = ObjApp.CommandBars(ComBarCtrlName).FindControl(, , CtrlName, , )
        If Not IsNothing(oCtrl) Then
            oCtrl.Delete()
        End If
    End Sub
    Sub DelButton(ByVal ComBarName As String, ByVal CtrlName As String)
        Dim oCtrl As Office.CommandBarControl
        oCtrl = ObjApp.CommandBars(ComBarName).FindControl(, , CtrlName, , )
        If Not IsNothing(oCtrl) Then
            oCtrl.Delete()
        End If
        oCtrl = Nothing

    End Sub

    Function AddMenu(ByVal AfterMenu As String, ByVal ctlname As String) As Office.CommandBarPopup

        Dim myctl As Office.CommandBarPopup
        Dim ret As Integer
        ' The new popup is inserted at the named menu's index, which puts it ahead of that menu.
        ' If the named menu is at 9, the popup takes 9 and the named one moves to 10.
        ret = ObjApp.CommandBars("Menu Bar").Controls(AfterMenu).Index
        myctl = ObjApp.CommandBars("Menu Bar").Controls.Add(Office.MsoControlType.msoControlPopup, , , ret, True)
        myctl.Caption = ctlname
        myctl.Visible = True
        myctl.Tag = myctl.Caption
        Return myctl

    End Function
    Function AddMenu(ByVal AfterMenu As Integer, ByVal ctlname As String) As Office.CommandBarPopup

        Dim myctl As Office.CommandBarPopup
        ' Here the number is used directly as the insert position.
        myctl = ObjApp.CommandBars("Menu Bar").Controls.Add(Office.MsoControlType.msoControlPopup, , , AfterMenu, True)
        myctl.Caption = ctlname
        myctl.Visible = True
        myctl.Tag = myctl.Caption
        Return myctl
    End Function
    Function AddButtonInMenu(ByVal myctl As Office.CommandBarPopup, ByVal btnname As String, ByVal ActionString As String) As Office.CommandBarButton

        Dim oButton As Office.CommandBarButton
        oButton = myctl.Controls.Add(Type:=Office.MsoControlType.msoControlButton, Temporary:=True)
        oButton.Caption = btnname
        oButton.Tag = oButton.Caption
        oButton.Style = Office.MsoButtonStyle.msoButtonCaption
        oButton.OnAction = ActionString
        oButton.Visible = True
        Return oButton
    End Function

    Function AddButtonInMenu(ByVal myctl As Office.CommandBarPopup, ByVal btnname As String) As Office.CommandBarButton

        Dim oButton As Office.CommandBarButton
        oButton = myctl.Controls.Add(Type:=Office.MsoControlType.msoControlButton, Temporary:=True)
        oButton.Caption = btnname
        oButton.Tag = oButton.Caption
        oButton.Style = Office.MsoButtonStyle.msoButtonCaption
        oButton.Visible = True
        Return oButton

    End Function
    ''' <summary>
    ''' Works like the overloads above, except that the caller supplies the control type.
    ''' </summary>
    Function AddButtonInMenu(ByVal myctl As Office.CommandBarPopup, ByVal btnname As String, ByVal MyType As Office.MsoControlType, ByVal ActionString As String) As Office.CommandBarButton

        Dim oButton As Office.CommandBarButton
        oButton = myctl.Controls.Add(Type:=MyType, Temporary:=True)
        oButton.Caption = btnname
        oButton.Tag = oButton.Caption
        oButton.Style = Office.MsoButtonStyle.msoButtonCaption
        oButton.OnAction = ActionString
        oButton.Visible = True
        Return oButton
    End Function

    ''' <summary>
    ''' Adds the button at the end of the named bar without an OnAction, so the caller must attach a
    ''' Click handler to the returned button for it to do anything.
    ''' </summary>
    Function AddButtonInToolBar(ByVal BasicToolBarName As String, ByVal btnname As String) As Office.CommandBarButton
        Dim oButton As Office.CommandBarButton
        ' The last argument makes the button temporary.
        oButton = ObjApp.CommandBars(BasicToolBarName).Controls.Add(Office.MsoControlType.msoControlButton, , , , True)
        oButton.Caption = btnname
        oButton.Tag = oButton.Caption
        oButton.Style = Office.MsoButtonStyle.msoButtonCaption
        oButton.Visible = True

        Return oButton
    End Function

    Function AddButtonInToolBar(ByVal BasicToolBarName As String, ByVal btnname As String, ByVal Action As String) As Office.CommandBarButton
        Dim oButton As Office.CommandBarButton
        oButton = ObjApp.CommandBars(BasicToolBarName).Controls.Add(Office.MsoControlType.msoControlButton, , , , True)
        oButton.Caption = btnname
        oButton.Tag = oButton.Caption
        oButton.Style = Office.MsoButtonStyle.msoButtonCaption
        oButton.OnAction = Action
        oButton.Visible = True

        Return oButton
    End Function

    ''' <summary>
    ''' No Tag is set here, so DelMenu and DelButton, which look controls up by Tag, do not match
    ''' this popup.
    ''' </summary>
    Function AddSubMenu(ByVal myctl As Office.CommandBarPopup, ByVal ctlname As String) As Office.CommandBarControl

        Dim OCTL As Office.CommandBarControl
        OCTL = myctl.Controls.Add(Type:=Office.MsoControlType.msoControlPopup, Temporary:=True)
        OCTL.Caption = ctlname
        OCTL.Visible = True
        Return OCTL
    End Function

    Sub New(ByVal SetWordObject As Object)
        ObjApp = SetWordObject
    End Sub
    ''' <summary>
    ''' Leaves ObjApp empty, so SetApplicationObject must be called before any other member.
    ''' </summary>
    Sub New()
    End Sub
End Class
