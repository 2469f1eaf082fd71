Imports MinoLix.Web.BusinessObjects

Namespace MinoLix.Web.Views
    ''' <summary>
    ''' Every member is write-only: presenters push results in and never read them back.
    ''' </summary>
    Public Interface IMembershipView
        WriteOnly Property UserInformation As UserInformation
        WriteOnly Property UserLogin As UserLogin
        WriteOnly Property IsExistingUser As Boolean
        WriteOnly Property UserUID As Integer
    End Interface

    Public Interface IDashboardView
        Inherits IMembershipView
        WriteOnly Property RedemptionInformation As List(Of RedemptionInformation)
        ''' <summary>
        ''' UserID and CartID can also be read, so a view can pass them to a presenter.
        ''' </summary>
        Property UserID As String
        Property CartID As Integer
    End Interface
End Namespace
