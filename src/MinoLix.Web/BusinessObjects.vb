Namespace MinoLix.Web.BusinessObjects
    ''' <summary>
    ''' MembershipPresenter fills this from the first matching row of Users, reading each column
    ''' with CStr.
    ''' </summary>
    Public Class UserInformation
        Public Property UserID As String
        Public Property FirstName As String
        Public Property LastName As String
        Public Property Address As String
        Public Property ApartmentSuite As String
        Public Property City As String
        Public Property State As String
        Public Property Zip As String
        Public Property Phone As String
    End Class

    Public Class UserLogin
        Public Enum Status
            ExistingUser
        End Enum

        Public Property LoginName As String
        Public Property LoginStatus As Status
    End Class

    ''' <summary>One row of the dashboard: a draft claim (cart item) or a submitted claim.</summary>
    Public Class RedemptionInformation
        ''' <summary>
        ''' DeleteCartItem deletes by this key. The tests expect a draft's Edit to save it as the
        ''' profile's CartID (for example item 1 on the first row).
        ''' </summary>
        Public Property ItemID As Integer
        Public Property ClientID As Integer
        Public Property SubmissionID As Integer
        ''' <summary>0 draft, 1 submitted, 2 no actions.</summary>
        Public Property Indicator As Integer
        Public Property PurchaseDate As Date
        Public Property SubmissionDate As Date
        Public Property Promotion As String
        Public Property Reward As String
        Public Property Status As String
    End Class
End Namespace
