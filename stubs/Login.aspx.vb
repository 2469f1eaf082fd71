' Stand-in for the program's sign-in page ~/Obsalia/Login.aspx, which is not part of this code:
' it signs in any login name that is entered and checks no password.
Public Class Obsalia_Login
    Inherits System.Web.UI.Page

    Protected WithEvents txtLoginName As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSignIn As System.Web.UI.WebControls.Button

    Protected Sub btnSignIn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSignIn.Click
        If IsValid Then
            ' Mono's RedirectFromLoginPage sends a sign-in without ReturnUrl to index.aspx, not to defaultUrl.
            System.Web.Security.FormsAuthentication.SetAuthCookie(txtLoginName.Text, False)
            Response.Redirect(System.Web.Security.FormsAuthentication.DefaultUrl, False)
        End If
    End Sub
End Class
