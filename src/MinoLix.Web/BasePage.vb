Namespace MinoLix.Web.UI
    ''' <summary>Base class of the site's pages.</summary>
    Public Class BasePage
        Inherits System.Web.UI.Page
    End Class
End Namespace
