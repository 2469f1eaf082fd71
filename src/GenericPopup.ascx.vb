''' <summary>A modal question: ShowPopup opens it, a click closes it and raises PopUpComplete.</summary>
Partial Public Class GenericPopup
    Inherits System.Web.UI.UserControl

    Public Enum PopUpButton
        YesNo
    End Enum

    ''' <summary>
    ''' Each member's name is written into pnlPopup's CssClass as it stands, so renaming a member
    ''' renames the class that the style sheet must match.
    ''' </summary>
    Public Enum PopUpIcon
        Question
    End Enum

    Public Enum PopUpWidth
        Normal
    End Enum

    Public Event PopUpComplete(ByVal sender As Object, ByVal e As PopUpCompleteEventArgs)

    Public Sub ShowPopup(ByVal buttons As PopUpButton, ByVal icon As PopUpIcon, ByVal width As PopUpWidth, ByVal title As String, ByVal message As String, ByVal commandName As String, ByVal commandArgument As String)
        ' The icon and width are style classes; the Yes and No buttons are the only set of buttons.
        pnlPopup.CssClass = "popupBackground " & icon.ToString() & " " & width.ToString()
        lblTitle.Text = title
        lblMessage.Text = message
        ' The command name and argument are kept in ViewState so they survive the postback caused
        ' by the Yes or No click. Complete reads them back there and hands them to the
        ' PopUpComplete handler, which can then tell which action the answer belongs to.
        ViewState("CommandName") = commandName
        ViewState("CommandArgument") = commandArgument
        pnlPopup.Visible = True
    End Sub

    Private Sub Complete(ByVal result As PopUpCompleteEventArgs.PopUpResult)
        ' The popup is hidden before the event is raised, so a handler that calls ShowPopup again
        ' leaves it open.
        pnlPopup.Visible = False
        RaiseEvent PopUpComplete(Me, New PopUpCompleteEventArgs(CStr(ViewState("CommandName")), CStr(ViewState("CommandArgument")), result))
    End Sub

    Protected Sub btnYes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYes.Click
        Complete(PopUpCompleteEventArgs.PopUpResult.Yes)
    End Sub

    Protected Sub btnNo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNo.Click
        Complete(PopUpCompleteEventArgs.PopUpResult.No)
    End Sub
End Class

''' <summary>
''' Carries the command name and argument given to ShowPopup back to the page, together with the
''' user's answer.
''' </summary>
Public Class PopUpCompleteEventArgs
    Inherits EventArgs

    Public Enum PopUpResult
        Yes
        No
    End Enum

    Public Sub New(ByVal commandName As String, ByVal commandArgument As String, ByVal result As PopUpResult)
        Me.CommandName = commandName
        Me.CommandArgument = commandArgument
        Me.Result = result
    End Sub

    Public ReadOnly Property CommandName As String
    Public ReadOnly Property CommandArgument As String
    Public ReadOnly Property Result As PopUpResult
End Class
