Imports System.Data.Common
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

' Runs against the site that "./run.sh test" serves on a fresh database from Schema.sql.
Public Class DashboardTests
    ''' <summary>
    ''' Redirects are not followed, so each test can assert the 302 response and its Location. The
    ''' cookie container keeps the forms-auth cookie between requests.
    ''' </summary>
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()}) With {
        .BaseAddress = New Uri(If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8091"))}
    ''' <summary>
    ''' Holds the body of the last response. PostBack and Rows read it, so each test depends on the
    ''' order of its requests.
    ''' </summary>
    Private _page As String

    ''' <summary>
    ''' Blocks on each asynchronous call with .Result. Passing no fields sends a GET; passing any
    ''' dictionary sends a form-encoded POST.
    ''' </summary>
    Private Function Send(ByVal path As String, Optional ByVal fields As Dictionary(Of String, String) = Nothing) As HttpResponseMessage
        Dim response As HttpResponseMessage = If(fields Is Nothing, _client.GetAsync(path).Result, _client.PostAsync(path, New FormUrlEncodedContent(fields)).Result)
        _page = response.Content.ReadAsStringAsync().Result
        Return response
    End Function

    ' Posts the last page back with all its hidden fields and the given name/value pairs.
    Private Function PostBack(ByVal path As String, ByVal ParamArray pairs() As String) As HttpResponseMessage
        Dim fields As New Dictionary(Of String, String)
        ' Matches only hidden inputs whose attributes come in the order type, name, id, value. The
        ' values are HTML-decoded, so view state goes back as the server sent it.
        For Each field As Match In Regex.Matches(_page, "<input type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""")
            fields(field.Groups(1).Value) = WebUtility.HtmlDecode(field.Groups(2).Value)
        Next
        ' The pairs alternate name and value (name0, value0, name1, value1). A pair overrides a
        ' hidden field of the same name.
        For i As Integer = 0 To pairs.Length - 1 Step 2
            fields(pairs(i)) = pairs(i + 1)
        Next
        Return Send(path, fields)
    End Function

    Private Function SignIn(ByVal loginName As String) As HttpResponseMessage
        Send("/Obsalia/Login.aspx")
        ' The sign-in page is fetched first for its view state. The final GET leaves the
        ' dashboard's HTML, or its redirect, as the last response.
        PostBack("/Obsalia/Login.aspx", "txtLoginName", loginName, "btnSignIn", "Sign in")
        Return Send("/Dashboard.aspx")
    End Function

    Private Function ClickImage(ByVal name As String) As HttpResponseMessage
        ' An image button click is posted as name.x and name.y; 4,4 is simply a point on the
        ' image.
        Return PostBack("/Dashboard.aspx", name & ".x", "4", name & ".y", "4")
    End Function

    Private Sub OpenPage(ByVal page As Integer)
        ' Page 1 is what the dashboard shows first. Page 2 is reached through the GridView pager's
        ' postback, with argument Page$2.
        If page = 2 Then PostBack("/Dashboard.aspx", "__EVENTTARGET", "gvDashboard", "__EVENTARGUMENT", "Page$2")
    End Sub

    Private Shared Function Sql(ByVal text As String) As Object
        Using connection As DbConnection = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
            ' Opens the site's database file, reached from the test output folder four levels up
            ' into src/App_Data, so the tests can read and change rows behind the site.
            connection.ConnectionString = "Data Source=" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/App_Data/App.db")
            connection.Open()
            Dim command As DbCommand = connection.CreateCommand()
            command.CommandText = text
            Return command.ExecuteScalar()
        End Using
    End Function

    Private Shared Function Profile(ByVal name As String) As String
        ' Reads jsmith's stored value for the given profile property, as text, just as
        ' SqliteProfileProvider wrote it.
        Return CStr(Sql("SELECT Value FROM Profiles WHERE UserName = 'jsmith' AND Name = '" & name & "'"))
    End Function

    Private Sub AssertRedirect(ByVal response As HttpResponseMessage, ByVal url As String)
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.Equal(url, response.Headers.Location.OriginalString)
    End Sub

    Private Function Rows() As String()
        ' Data rows carry the class row or alternateRow, so header and pager rows are left out.
        ' Singleline lets .*? span the lines inside a row.
        Return Regex.Matches(_page, "<tr class=""(row|alternateRow)"">.*?</tr>", RegexOptions.Singleline).Cast(Of Match)().Select(Function(m) m.Value).ToArray()
    End Function

    <Fact>
    Public Sub SignedOutVisitorIsSentToSignIn()
        AssertRedirect(Send("/Dashboard.aspx"), "/Obsalia/Login.aspx")
    End Sub

    <Fact>
    Public Sub CustomerSeesDetailsAndFirstPageOfRedemptions()
        SignIn("jsmith")
        Assert.Equal("Obsalia Rebates - Dashboard", Regex.Match(_page, "<title>\s*(.*?)\s*</title>").Groups(1).Value)
        Assert.Contains("Jane O&#39;Neil<br />12 Oak &amp; Pine St Apt &lt;4&gt;<br />Springfield, IL 62701<br />217-555-0101", _page)
        Dim page1 As String() = Rows()
        ' Six rows with alternating styles plus a Page$2 link mean the first page holds six
        ' redemptions.
        Assert.Equal({"row", "alternateRow", "row", "alternateRow", "row", "alternateRow"}, page1.Select(Function(r) Regex.Match(r, "class=""(\w+)").Groups(1).Value))
        Assert.Contains("Page$2", _page)
        ' Draft with no dates and no submission yet: all three labels blank, Edit and Delete shown.
        Assert.Equal(3, Regex.Matches(page1(0), "_0""></span>").Count)
        Assert.Contains("btnEdit", page1(0))
        Assert.Contains("btnDelete", page1(0))
        Assert.DoesNotContain("btnViewReceipt", page1(0))
        ' Submitted: dates and number shown, only View Receipt.
        Assert.Contains(">30005</span>", page1(4))
        Assert.Contains(">02/15/2026</span>", page1(4))
        Assert.Contains("btnViewReceipt", page1(4))
        Assert.DoesNotContain("btnEdit", page1(4))
    End Sub

    <Fact>
    Public Sub SecondPageShowsTheRestIncludingRedemptionsUnderTheSameIdentifier()
        SignIn("jsmith")
        OpenPage(2)
        Dim page2 As String() = Rows()
        Assert.Contains("Dalvevio Winter", page2(0))
        Assert.Contains("Partner Winter", page2(1))
        ' Indicator 2: no actions.
        Assert.Contains("Obsalia Fall", page2(2))
        Assert.DoesNotContain("<input", page2(2))
        Assert.DoesNotContain("btnViewReceipt", page2(2))
        Assert.Contains("CydeTec Summer", page2(3))
    End Sub

    <Fact>
    Public Sub CustomerWithIdentifierMinusOneSeesOwnRedemptions()
        SignIn("mlopez")
        Assert.Equal(2, Rows().Length)
        Assert.Contains("CydeTec Holiday", _page)
    End Sub

    <Theory>
    <InlineData("tnguyen")>
    <InlineData("nobody")>
    Public Sub UnlinkedOrUnknownUserIsSignedOut(ByVal loginName As String)
        Dim response As HttpResponseMessage = SignIn(loginName)
        AssertRedirect(response, "/Obsalia/Login.aspx?typ=001")
        ' An emptied .MONOAUTH cookie shows the forms-auth ticket was removed, and the next
        ' request is sent back to sign-in.
        Assert.Contains(response.Headers.GetValues("Set-Cookie"), Function(c) c.StartsWith(".MONOAUTH=;"))
        AssertRedirect(Send("/Dashboard.aspx"), "/Obsalia/Login.aspx")
    End Sub

    <Fact>
    Public Sub NewClaimClearsProfileAndOpensStep1()
        SignIn("jsmith")
        ClickImage("gvDashboard$ctl03$btnEdit")
        ' Edit stores a CartID first. This SQL then sets every jsmith profile value to 77, so the
        ' asserts can show that Submit a New Claim resets both values to 0.
        Sql("UPDATE Profiles SET Value = '77' WHERE UserName = 'jsmith'")
        ' The click above was answered with a redirect, so the dashboard is fetched again to have
        ' a page to post back.
        Send("/Dashboard.aspx")
        AssertRedirect(PostBack("/Dashboard.aspx", "btnSubmitNew", "Submit a New Claim"), "/Obsalia/Step1.aspx")
        Assert.Equal("0", Profile("CartID"))
        Assert.Equal("0", Profile("SubmissionID"))
    End Sub

    ''' <summary>
    ''' ctl02 is the first data row of a page, ctl03 the second, and so on. Each URL follows the
    ''' row's promotion; for example, item 2 opens /CydeTec/Step1.aspx.
    ''' </summary>
    <Theory>
    <InlineData(1, "ctl02", "1", "/Obsalia/Step1.aspx")>
    <InlineData(1, "ctl03", "2", "/CydeTec/Step1.aspx")>
    <InlineData(1, "ctl04", "3", "/Dalvevio/Step1.aspx")>
    <InlineData(1, "ctl05", "4", "/Obsalia/Step1.aspx")>
    <InlineData(2, "ctl05", "10", "/CydeTec/Step1.aspx")>
    Public Sub EditDraftSavesCartAndOpensItsPromotion(ByVal page As Integer, ByVal row As String, ByVal itemID As String, ByVal url As String)
        SignIn("jsmith")
        ' Viewing receipt 30005 first puts a nonzero SubmissionID in the profile, so the test can
        ' show that Edit sets it back to 0.
        PostBack("/Dashboard.aspx", "__EVENTTARGET", "gvDashboard$ctl06$btnViewReceipt")
        Send("/Dashboard.aspx")
        OpenPage(page)
        AssertRedirect(ClickImage("gvDashboard$" & row & "$btnEdit"), url)
        Assert.Equal(itemID, Profile("CartID"))
        Assert.Equal("0", Profile("SubmissionID"))
    End Sub

    <Theory>
    <InlineData(1, "ctl06", "30005", "/Obsalia/User/OnlineReceipt.aspx")>
    <InlineData(1, "ctl07", "30006", "/CydeTec/User/OnlineReceipt.aspx")>
    <InlineData(2, "ctl02", "30007", "/Dalvevio/User/OnlineReceipt.aspx")>
    <InlineData(2, "ctl03", "30008", "/Obsalia/User/OnlineReceipt.aspx")>
    Public Sub ViewReceiptSavesSubmissionAndOpensItsPromotion(ByVal page As Integer, ByVal row As String, ByVal submissionID As String, ByVal url As String)
        SignIn("jsmith")
        ' Edit stores a CartID first, so the test can show that View Receipt sets it back to 0.
        ClickImage("gvDashboard$ctl03$btnEdit")
        Send("/Dashboard.aspx")
        OpenPage(page)
        ' View Receipt is posted through __EVENTTARGET, not as an image click.
        AssertRedirect(PostBack("/Dashboard.aspx", "__EVENTTARGET", "gvDashboard$" & row & "$btnViewReceipt"), url)
        Assert.Equal(submissionID, Profile("SubmissionID"))
        Assert.Equal("0", Profile("CartID"))
    End Sub

    <Fact>
    Public Sub DeleteAsksFirstAndOnlyYesDeletes()
        SignIn("jsmith")
        OpenPage(2)
        ' ctl06 on page 2 is item 11, the Obsalia Summer draft; clicking Delete only opens the
        ' confirmation popup.
        ClickImage("gvDashboard$ctl06$btnDelete")
        Assert.Contains("Are you sure?", _page)
        Assert.Contains("Are you sure you want to delete this redemption?<br /><br />", _page)
        ' Answering No hides the popup and leaves item 11 in the database.
        PostBack("/Dashboard.aspx", "myModalPopup$btnNo", "No")
        Assert.DoesNotContain("Are you sure?", _page)
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM Redemptions WHERE ItemID = 11"))

        ClickImage("gvDashboard$ctl06$btnDelete")
        ' As the browser sends it: an asynchronous post of UpdatePanel1, answered with its new content.
        _client.DefaultRequestHeaders.Add("X-MicrosoftAjax", "Delta=true")
        ' UpdatePanel1|myModalPopup$btnYes names the panel and the button behind the async post.
        ' The reply comes in the delta format checked next, not as a full page.
        PostBack("/Dashboard.aspx", "myModalPopup$btnYes", "Yes", "ScriptManager1", "UpdatePanel1|myModalPopup$btnYes", "__ASYNCPOST", "true")
        Assert.Contains("|updatePanel|UpdatePanel1|", _page)
        Assert.Contains("CydeTec Summer", _page)
        Assert.DoesNotContain("Obsalia Summer", _page)
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Redemptions WHERE ItemID = 11"))
    End Sub
End Class
