' Code-behind for a signed-in user's dashboard page, which shows the user's contact details and a
' paged grid of redemptions with edit, delete and view-receipt actions. Both presenters are
' created at Init with the page as their view, and they return results by setting the view
' properties: the membership presenter supplies user information and a UID, and the dashboard
' presenter supplies the redemption list, which is bound to the grid at once. UserID, CartID and
' UniqueIdentifierID are kept in ViewState so postback handlers can reuse the values found on the
' first load. A delete first opens a confirmation popup, and the grid is rebound in LoadComplete
' once the delete is confirmed. Edit and receipt actions save IDs to the Profile and redirect to
' the folder chosen by the row's ClientID data key.
Imports System.Text
Imports System.Web
Imports System.Web.Security
Imports System.Web.HttpContext
Imports System.Web.UI.WebControls

Imports MinoLix.Web
Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Views
Imports MinoLix.Web.Presenters

Imports AppGlobal

Partial Public Class User_Dashboard
    Inherits MinoLix.Web.UI.BasePage
    Implements System.Web.SessionState.IRequiresSessionState, IMembershipView, IDashboardView

#Region "Variables"
    ''' <summary>
    ''' Set only by myModalPopup_PopUpComplete and read in LoadComplete. Control event handlers run
    ''' between Load and LoadComplete, so the flag is already set when it is checked. Being a plain
    ''' field, it starts False on every request.
    ''' </summary>
    Private _cartItemDeleted As Boolean = False            'Flag to determine if the item was deleted and we should reload page
    Private _pageIndexChange As Boolean = False
    Private membershipPresenter As MembershipPresenter
    Private dashboardPresenter As DashboardPresenter
    Private _isExistingUser As Boolean
    ''' <summary>
    ''' Per-request caches behind the ViewState-backed properties below; they start empty on each
    ''' postback and are refilled from ViewState on first read.
    ''' </summary>
    Private _userID As String
    Private _cartID As Integer
    Private _uniqueIdentifierID As Integer
#End Region
#Region "Custom Properties"
    ''' <summary>
    ''' Called by the membership presenter. Storing UserID here also writes it to ViewState, which
    ''' is how LoadPageData gets a UserID for its later presenter calls. A Nothing value changes
    ''' neither the ID nor the label.
    ''' </summary>
    Public WriteOnly Property LoginUserInformation() As BusinessObjects.UserInformation Implements Views.IMembershipView.UserInformation
        Set(ByVal value As BusinessObjects.UserInformation)
            If Not value Is Nothing Then
                Me.UserID = value.UserID
                DisplayUserInfo(value)
            End If
        End Set
    End Property
    Public WriteOnly Property LoginResult() As BusinessObjects.UserLogin Implements Views.IMembershipView.UserLogin
        Set(ByVal value As BusinessObjects.UserLogin)

        End Set
    End Property

    Public WriteOnly Property IsExistingUser() As Boolean Implements Views.IMembershipView.IsExistingUser
        Set(ByVal value As Boolean)
            _isExistingUser = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the UID into UniqueIdentifierID, so it is persisted in ViewState along with the other
    ''' IDs.
    ''' </summary>
    Public WriteOnly Property LoginUserUID() As Integer Implements Views.IMembershipView.UserUID
        Set(ByVal value As Integer)
            Me.UniqueIdentifierID = value
        End Set
    End Property

#Region "Dashboard View Properties"
    ''' <summary>
    ''' Binding happens inside the setter, so each GetRedemptionInformation call redraws the grid
    ''' using whatever PageIndex is current at that moment.
    ''' </summary>
    Public WriteOnly Property RedemptionInformation() As System.Collections.Generic.List(Of BusinessObjects.RedemptionInformation) Implements Views.IDashboardView.RedemptionInformation
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.RedemptionInformation))
            gvDashboard.DataSource = value
            gvDashboard.DataBind()

        End Set
    End Property
#End Region

    ''' <summary>
    ''' In VB, comparing with "" also matches Nothing, so a fresh field on a postback falls back to
    ''' the value the setter saved in ViewState on the first load.
    ''' </summary>
    Public Property UserID() As String Implements Views.IDashboardView.UserID
        Get
            If _userID = "" Then
                _userID = CStr(ViewState("UserID"))
            End If
            Return _userID
        End Get
        Set(ByVal value As String)
            _userID = value
            ViewState("UserID") = value
        End Set
    End Property

    Public Property CartID() As Integer Implements Views.IDashboardView.CartID
        Get
            ' Comparing an Integer with Nothing tests for 0, so a stored 0 is reread from
            ' ViewState on every get. A missing key converts to 0.
            If _cartID = Nothing Then
                _cartID = CType(ViewState("CartID"), Integer)
            End If

            Return _cartID
        End Get
        Set(ByVal value As Integer)
            _cartID = value
            ViewState("CartID") = value
        End Set
    End Property

    Public Property UniqueIdentifierID() As Integer
        Get
            ' Same fallback as CartID. Nonzero values such as -1 stay cached after the first read,
            ' while 0 triggers a ViewState reread each time.
            If _uniqueIdentifierID = Nothing Then
                _uniqueIdentifierID = CType(ViewState("UniqueIdentifierID"), Integer)
            End If

            Return _uniqueIdentifierID
        End Get

        Set(ByVal value As Integer)
            _uniqueIdentifierID = value
            ViewState("UniqueIdentifierID") = value
        End Set
    End Property

#End Region

#Region "Page Events"
    Protected Sub User_Dashboard_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Available for gracefully handling any application errors encountered during lifespan of page request
    End Sub

    ''' <summary>
    ''' Created at Init so both presenters exist before Load and before any control event handler
    ''' that calls them.
    ''' </summary>
    Protected Sub User_Dashboard_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        membershipPresenter = New MembershipPresenter(Me)
        dashboardPresenter = New DashboardPresenter(Me)
    End Sub

    Protected Sub User_Dashboard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set the page title
        Me.Page.Title = System.Configuration.ConfigurationManager.AppSettings("WebSiteName") & "Dashboard"

        ' Only the first, non-postback load calls LoadPageData. Postbacks depend on ViewState for
        ' the grid, the label and the stored IDs.
        If Request.IsAuthenticated Then
            If Me.Page.IsPostBack Then
                ' Do any post-back processing here
            Else
                ' Do any first-time page load processing here
                LoadPageData()
            End If
        Else
            ' For whatever reason the user is not logged in, redirect back to the login page
            System.Web.HttpContext.Current.Response.Redirect("~/Obsalia/Login.aspx", False)
            ' Redirect with False does not abort the thread. CompleteRequest skips the remaining
            ' pipeline stages, but the rest of this page's code still runs for this request.
            System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
        End If
    End Sub

    Protected Sub User_Dashboard_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LoadComplete
        ' Rebinding after a confirmed delete lets the same response show the grid without the
        ' removed row.
        If Page.IsPostBack Then
            If _cartItemDeleted Then
                Me.dashboardPresenter.GetRedemptionInformation(Me.UserID, Me.UniqueIdentifierID)
            End If
        End If
    End Sub
#End Region


#Region "Controls Event Handlers"

    Protected Sub btnSubmitNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSubmitNew.Click
        ' Both Profile IDs are zeroed and saved before the redirect, so Step1 does not pick up an
        ' earlier cart or submission.
        Profile.CartID = 0
        Profile.SubmissionID = 0
        Profile.Save()
        System.Web.HttpContext.Current.Response.Redirect("~/Obsalia/Step1.aspx", False)
        System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
    End Sub

#Region "GridView"

    Protected Sub gvDashboard_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles gvDashboard.PageIndexChanging

        If Me.User.Identity.IsAuthenticated Then
            ' PageIndex has to be set before the presenter call, because the RedemptionInformation
            ' setter binds the grid immediately.
            gvDashboard.PageIndex = e.NewPageIndex
            Me.dashboardPresenter.GetRedemptionInformation(Me.UserID, Me.UniqueIdentifierID)
        End If

    End Sub

    Protected Sub gvDashboard_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles gvDashboard.RowCommand

        If e.CommandName = "EditRedemption" Then
            Dim btn As ImageButton = CType(e.CommandSource, ImageButton)
            Dim row As GridViewRow = CType(btn.NamingContainer, GridViewRow)

            ' For edit buttons, CommandArgument holds the ItemID set in RowDataBound. The row
            ' found through the button's NamingContainer supplies the ClientID data key that picks
            ' the folder.
            Dim itemCartID As Integer = CInt(e.CommandArgument)
            Dim promotionTemplate As String = CStr(gvDashboard.DataKeys(row.RowIndex)("ClientID"))

            AppGlobal.ClearWebsiteProfileProperties(Me.Profile)
            Me.Profile.CartID = itemCartID
            ' The Profile is saved before redirecting so the Step1 page can read the new CartID.
            Me.Profile.Save()

            ' The template value chooses the promotion folder. Any value other than "2" or "3"
            ' opens the Obsalia pages.
            Select Case promotionTemplate
                Case "1"
                    System.Web.HttpContext.Current.Response.Redirect("~/Obsalia/Step1.aspx", False)
                    System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
                Case "2"
                    System.Web.HttpContext.Current.Response.Redirect("~/CydeTec/Step1.aspx", False)
                    System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
                Case "3"
                    System.Web.HttpContext.Current.Response.Redirect("~/Dalvevio/Step1.aspx", False)
                    System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
                Case Else
                    System.Web.HttpContext.Current.Response.Redirect("~/Obsalia/Step1.aspx", False)
                    System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
            End Select

        ElseIf e.CommandName = "DeleteRedemption" Then
            ' Nothing is deleted yet. The popup carries the command name and ItemID through to
            ' myModalPopup_PopUpComplete, which performs the delete only if the user answers Yes.
            Me.myModalPopup.ShowPopup(GenericPopup.PopUpButton.YesNo, _
                                     GenericPopup.PopUpIcon.Question, _
                                     GenericPopup.PopUpWidth.Normal, _
                                     "Are you sure?", _
                                     "Are you sure you want to delete this redemption?<br /><br />", _
                                     "DeleteRedemption", _
                                     CStr(e.CommandArgument))

        ElseIf e.CommandName = "ViewReceipt" Then
            Dim btn As LinkButton = CType(e.CommandSource, LinkButton)
            Dim row As GridViewRow = CType(btn.NamingContainer, GridViewRow)

            ' For receipt links, CommandArgument is the SubmissionID that RowDataBound sets on
            ' rows with Indicator 1.
            Dim submissionID As Integer = CInt(e.CommandArgument)
            Dim promotionTemplate As String = CStr(gvDashboard.DataKeys(row.RowIndex)("ClientID"))

            AppGlobal.ClearWebsiteProfileProperties(Me.Profile)
            Me.Profile.SubmissionID = submissionID
            Me.Profile.Save()

            ' Uses the same folder mapping as editing: "2" goes to CydeTec, "3" to Dalvevio, and
            ' any other value, including "1", goes to Obsalia.
            Select Case promotionTemplate
                Case "1"
                    System.Web.HttpContext.Current.Response.Redirect("~/Obsalia/User/OnlineReceipt.aspx", False)
                    System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
                Case "2"
                    System.Web.HttpContext.Current.Response.Redirect("~/CydeTec/User/OnlineReceipt.aspx", False)
                    System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
                Case "3"
                    System.Web.HttpContext.Current.Response.Redirect("~/Dalvevio/User/OnlineReceipt.aspx", False)
                    System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
                Case Else
                    System.Web.HttpContext.Current.Response.Redirect("~/Obsalia/User/OnlineReceipt.aspx", False)
                    System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
            End Select
        End If

    End Sub

    Protected Sub gvDashboard_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvDashboard.RowCreated
        ' Only data rows are styled. A row whose state combines flags, such as Alternate with
        ' Edit, matches neither branch and keeps its existing CssClass.
        If e.Row.RowType = DataControlRowType.DataRow Then
            If e.Row.RowState = DataControlRowState.Normal Then
                e.Row.CssClass = "row"
            ElseIf e.Row.RowState = DataControlRowState.Alternate Then
                e.Row.CssClass = "alternateRow"
            End If

        End If
    End Sub
    Protected Sub gvDashboard_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvDashboard.RowDataBound

        If e.Row.RowType = DataControlRowType.DataRow Then


            Dim btnEdit As ImageButton = CType(e.Row.FindControl("btnEdit"), ImageButton)
            Dim btnDelete As ImageButton = CType(e.Row.FindControl("btnDelete"), ImageButton)
            Dim btnViewReceipt As LinkButton = CType(e.Row.FindControl("btnViewReceipt"), LinkButton)
            Dim lblPurchaseDate As Label = CType(e.Row.FindControl("lblPurchaseDate"), Label)
            Dim lblSubmissionDate As Label = CType(e.Row.FindControl("lblSubmissionDate"), Label)
            Dim lblSubmissionID As Label = CType(e.Row.FindControl("lblSubmissionID"), Label)
            ' The cast requires each DataItem to be a RedemptionInformation, as supplied through
            ' the RedemptionInformation setter.
            Dim itemValue As BusinessObjects.RedemptionInformation = CType(e.Row.DataItem, BusinessObjects.RedemptionInformation)

            'Hide / Show submission ID
            If itemValue.SubmissionID > 0 Then
                ' A SubmissionID of zero or less shows as a blank cell.
                lblSubmissionID.Text = CStr(itemValue.SubmissionID)
            Else
                lblSubmissionID.Text = String.Empty
            End If

            'Hide / Show purchase date
            If itemValue.PurchaseDate = CDate("01/01/1900") Then
                ' 1 January 1900 is treated as "no date". Because day and month are both 01, CDate
                ' reads the string the same way under day-first and month-first cultures.
                lblPurchaseDate.Text = String.Empty
            Else
                ' ShortDate formatting follows the current culture, so 5 May 2012 may appear as
                ' 5/5/2012 or 05/05/2012 depending on it.
                lblPurchaseDate.Text = FormatDateTime(itemValue.PurchaseDate, DateFormat.ShortDate)
            End If

            'Hide / Show submission date
            If itemValue.SubmissionDate = CDate("01/01/1900") Then
                lblSubmissionDate.Text = String.Empty

            Else
                lblSubmissionDate.Text = FormatDateTime(itemValue.SubmissionDate, DateFormat.ShortDate)
            End If

            ' Indicator picks the actions. 0 gives edit and delete keyed by ItemID, 1 gives a
            ' receipt link keyed by SubmissionID, and 2 hides all three. Any other value leaves
            ' the controls as the row template created them.
            If itemValue.Indicator = 0 Then

                btnEdit.Visible = True
                btnEdit.CommandArgument = CStr(itemValue.ItemID)
                btnDelete.Visible = True
                btnDelete.CommandArgument = CStr(itemValue.ItemID)
                btnViewReceipt.Visible = False

            ElseIf itemValue.Indicator = 1 Then

                btnEdit.Visible = False
                btnDelete.Visible = False
                btnViewReceipt.Visible = True
                btnViewReceipt.CommandArgument = CStr(itemValue.SubmissionID)

            ElseIf itemValue.Indicator = 2 Then
                btnEdit.Visible = False
                btnDelete.Visible = False
                btnViewReceipt.Visible = False
            End If


        End If
    End Sub

#End Region

#Region "ModalPopup"
    ''' <summary>
    ''' Runs on the postback raised when the popup closes. Only a Yes answer to a DeleteRedemption
    ''' prompt deletes anything. The ItemID is stored through CartID, which also writes it to
    ''' ViewState, and the flag makes LoadComplete rebind the grid.
    ''' </summary>
    Protected Sub myModalPopup_PopUpComplete(sender As Object, e As PopUpCompleteEventArgs) Handles myModalPopup.PopUpComplete

        If e.CommandName = "DeleteRedemption" Then
            If e.Result = PopUpCompleteEventArgs.PopUpResult.Yes Then
                CartID = CInt(e.CommandArgument)
                Me.dashboardPresenter.DeleteCartItem(CartID)
                _cartItemDeleted = True
            End If
        End If
    End Sub

#End Region

#End Region

#Region "Helper Methods"
    ''' <summary>
    ''' The order of calls matters: GetExistingUserInformation fills UserID through
    ''' LoginUserInformation, and that UserID is then passed to GetUniqueIdentifierID. Swapping them
    ''' would send an empty UserID.
    ''' </summary>
    Protected Sub LoadPageData()
        'Gather the user login info
        Global.Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadPageData", String.Empty)

        Dim userLogin As New UserLogin
        'Populate the view with the redemption info

        userLogin.LoginName = Me.User.Identity.Name
        userLogin.LoginStatus = UserLogin.Status.ExistingUser

        Me.membershipPresenter.GetExistingUserInformation(userLogin)
        Me.dashboardPresenter.GetUniqueIdentifierID(UserID)

        ' -1 and positive IDs both load redemptions. 0 and anything below -1, such as -5, sign the
        ' user out and return them to login with typ=001. If no UID was ever stored, the default 0
        ' also takes the sign-out path.
        Select Case UniqueIdentifierID
            Case -1
                'The redemption information should still work based on user id.
                Me.dashboardPresenter.GetRedemptionInformation(Me.UserID, Me.UniqueIdentifierID)
            Case 0
                FormsAuthentication.SignOut()
                ' Unlike the other redirects in this page, this overload does not pass False, so
                ' it ends the response at once and the code after it does not run.
                HttpContext.Current.Response.Redirect("~/Obsalia/Login.aspx?typ=001")
            Case Is < -1                'user is not associated with any membership phone number.
                FormsAuthentication.SignOut()
                HttpContext.Current.Response.Redirect("~/Obsalia/Login.aspx?typ=001")
            Case Else
                Me.dashboardPresenter.GetRedemptionInformation(Me.UserID, Me.UniqueIdentifierID)
        End Select

    End Sub

    ''' <summary>
    ''' Each field is HTML-encoded because Label.Text is written to the page as raw markup. Only the
    ''' literal line breaks added here render as HTML.
    ''' </summary>
    Protected Sub DisplayUserInfo(ByVal userInfo As UserInformation)
        ' Display the user info. We do that with this code, simple HTML or
        '   of course may use a user control or server control to render this data
        Dim output As StringBuilder = New StringBuilder()
        output.Append(HttpUtility.HtmlEncode(userInfo.FirstName)).Append(" ").Append(HttpUtility.HtmlEncode(userInfo.LastName)).Append("<br />")
        output.Append(HttpUtility.HtmlEncode(userInfo.Address)).Append(" ").Append(HttpUtility.HtmlEncode(userInfo.ApartmentSuite)).Append("<br />")
        output.Append(HttpUtility.HtmlEncode(userInfo.City)).Append(", ").Append(HttpUtility.HtmlEncode(userInfo.State)).Append(" ").Append(HttpUtility.HtmlEncode(userInfo.Zip)).Append("<br />")
        output.Append(HttpUtility.HtmlEncode(userInfo.Phone))
        Me.lblUserInfo.Text = output.ToString()
    End Sub

    ''' <summary>
    ''' Builds an in-memory table of seven text columns holding two fixed sample rows, then binds
    ''' the grid to the DataSet instead of to a RedemptionInformation list.
    ''' </summary>
    Private Sub DummyDataforGridview()

        'get values from purchase infomation object
        'use this dataset to populate gridview


        Dim ds As New DataSet
        ' Tables.Add() creates a table with a default name and adds it to the set. Binding to the
        ' DataSet uses its first table, which is this one.
        Dim dt As DataTable = ds.Tables.Add()

        'simulating database query

        Dim col1 As DataColumn = New DataColumn("ID")
        Dim col2 As DataColumn = New DataColumn("Promotion")
        Dim col3 As DataColumn = New DataColumn("Reward")
        Dim col4 As DataColumn = New DataColumn("PurchaseDate")
        Dim col5 As DataColumn = New DataColumn("SubmissionID")
        Dim col6 As DataColumn = New DataColumn("SubmissionDate")
        Dim col7 As DataColumn = New DataColumn("Status")

        dt.Columns.Add(col1)
        dt.Columns.Add(col2)
        dt.Columns.Add(col3)
        dt.Columns.Add(col4)
        dt.Columns.Add(col5)
        dt.Columns.Add(col6)
        dt.Columns.Add(col7)

        Dim pRow As DataRow

        pRow = dt.NewRow
        pRow("ID") = "1"
        pRow("Promotion") = "Test 1"
        pRow("Reward") = "$70 Obsalia MasterCard Prepaid Card"
        pRow("PurchaseDate") = "05/05/12"
        pRow("SubmissionID") = "12345"
        pRow("SubmissionDate") = "05/02/12"
        pRow("Status") = "Processing"

        dt.Rows.Add(pRow)

        Dim pRow1 As DataRow
        pRow1 = dt.NewRow
        pRow1("ID") = "2"
        pRow1("Promotion") = "Test 2"
        pRow1("Reward") = "$70 Obsalia MasterCard Prepaid Card"
        pRow1("PurchaseDate") = "05/05/12"
        pRow1("SubmissionID") = "25258"
        pRow1("SubmissionDate") = "05/02/12"
        pRow1("Status") = "Processing"

        dt.Rows.Add(pRow1)
        gvDashboard.DataSource = ds

        gvDashboard.DataBind()
    End Sub

#End Region


End Class
