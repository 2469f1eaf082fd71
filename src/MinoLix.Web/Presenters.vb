Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Views

Namespace MinoLix.Web.Presenters
    Public Class MembershipPresenter
        Private ReadOnly _view As IMembershipView

        Public Sub New(ByVal view As IMembershipView)
            _view = view
        End Sub

        ''' <summary>
        ''' Looks the user up by login name and uses only the first matching row. IsExistingUser is
        ''' set in either case, but UserInformation is set only when a row exists and is left unset
        ''' otherwise.
        ''' </summary>
        Public Sub GetExistingUserInformation(ByVal userLogin As UserLogin)
            Dim users As DataTable = DataAccess.Query("SELECT * FROM Users WHERE LoginName = @p0", userLogin.LoginName)
            _view.IsExistingUser = users.Rows.Count > 0
            If users.Rows.Count > 0 Then
                Dim user As DataRow = users.Rows(0)
                _view.UserInformation = New UserInformation With {
                    .UserID = CStr(user("UserID")), .FirstName = CStr(user("FirstName")), .LastName = CStr(user("LastName")),
                    .Address = CStr(user("Address")), .ApartmentSuite = CStr(user("ApartmentSuite")), .City = CStr(user("City")),
                    .State = CStr(user("State")), .Zip = CStr(user("Zip")), .Phone = CStr(user("Phone"))}
            End If
        End Sub
    End Class

    Public Class DashboardPresenter
        Private ReadOnly _view As IDashboardView

        Public Sub New(ByVal view As IDashboardView)
            _view = view
        End Sub

        ''' <summary>Sets the view's UserUID to the user's UniqueIdentifierID, 0 where there is no such user.</summary>
        Public Sub GetUniqueIdentifierID(ByVal userID As String)
            Dim users As DataTable = DataAccess.Query("SELECT UniqueIdentifierID FROM Users WHERE UserID = @p0", userID)
            _view.UserUID = If(users.Rows.Count > 0, CInt(users.Rows(0)(0)), 0)
        End Sub

        ''' <summary>
        ''' Rows match on either the user's ID or the shared identifier, so claims stored under the
        ''' same identifier by another user row also show. Ordering by ItemID fixes the dashboard's
        ''' row order and therefore its paging.
        ''' </summary>
        Public Sub GetRedemptionInformation(ByVal userID As String, ByVal uniqueIdentifierID As Integer)
            Dim list As New List(Of RedemptionInformation)
            For Each row As DataRow In DataAccess.Query("SELECT * FROM Redemptions WHERE UserID = @p0 OR UniqueIdentifierID = @p1 ORDER BY ItemID", userID, uniqueIdentifierID).Rows
                list.Add(New RedemptionInformation With {
                    .ItemID = CInt(row("ItemID")), .ClientID = CInt(row("ClientID")), .SubmissionID = CInt(row("SubmissionID")),
                    .Indicator = CInt(row("Indicator")), .PurchaseDate = CDate(row("PurchaseDate")), .SubmissionDate = CDate(row("SubmissionDate")),
                    .Promotion = CStr(row("Promotion")), .Reward = CStr(row("Reward")), .Status = CStr(row("Status"))})
            Next
            ' The view gets a new list on each call, replacing what it had before. No matching
            ' rows gives an empty list, not Nothing.
            _view.RedemptionInformation = list
        End Sub

        ''' <summary>
        ''' The cartID is matched against ItemID, so this deletes the one Redemptions row with that
        ''' key whatever its Indicator.
        ''' </summary>
        Public Sub DeleteCartItem(ByVal cartID As Integer)
            DataAccess.Execute("DELETE FROM Redemptions WHERE ItemID = @p0", cartID)
        End Sub
    End Class
End Namespace
