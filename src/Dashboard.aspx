<%@ Page AutoEventWireup="false" Inherits="User_Dashboard" %>
<%@ Register TagPrefix="uc" TagName="GenericPopup" Src="~/GenericPopup.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title></title>
    <style>
        .alternateRow { background: #eef; }
        .popupBackground { position: fixed; top: 0; left: 0; right: 0; bottom: 0; background: rgba(0,0,0,.4); }
        .popup { width: 400px; margin: 100px auto; padding: 1em; background: #fff; }
        .popupTitle { display: block; font-weight: bold; }
    </style>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <p>
            <asp:Image ID="Image1" runat="server" ImageUrl="~/images/FindDealer.png" AlternateText="" />
            <asp:HyperLink ID="lnkFindDealer" runat="server" NavigateUrl="~/Obsalia/FindDealer.aspx" Text="Find a Dealer" />
            <asp:Image ID="Image2" runat="server" ImageUrl="~/images/ContactUs.png" AlternateText="" />
            <asp:HyperLink ID="lnkContactUs" runat="server" NavigateUrl="~/Obsalia/ContactUs.aspx" Text="Contact Us" />
        </p>
        <p><asp:Label ID="lblUserInfo" runat="server" /></p>
        <asp:Button ID="btnSubmitNew" runat="server" Text="Submit a New Claim" />
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <asp:GridView ID="gvDashboard" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="6" DataKeyNames="ClientID">
                    <Columns>
                        <asp:BoundField DataField="Promotion" HeaderText="Promotion" />
                        <asp:BoundField DataField="Reward" HeaderText="Reward" />
                        <asp:TemplateField HeaderText="Purchase Date">
                            <ItemTemplate><asp:Label ID="lblPurchaseDate" runat="server" /></ItemTemplate>
                        </asp:TemplateField>
                        <asp:TemplateField HeaderText="Submission ID">
                            <ItemTemplate><asp:Label ID="lblSubmissionID" runat="server" /></ItemTemplate>
                        </asp:TemplateField>
                        <asp:TemplateField HeaderText="Submission Date">
                            <ItemTemplate><asp:Label ID="lblSubmissionDate" runat="server" /></ItemTemplate>
                        </asp:TemplateField>
                        <asp:BoundField DataField="Status" HeaderText="Status" />
                        <asp:TemplateField>
                            <ItemTemplate>
                                <asp:ImageButton ID="btnEdit" runat="server" CommandName="EditRedemption" ImageUrl="~/images/Edit.png" AlternateText="Edit" Visible="false" />
                                <asp:ImageButton ID="btnDelete" runat="server" CommandName="DeleteRedemption" ImageUrl="~/images/Delete.png" AlternateText="Delete" Visible="false" />
                                <asp:LinkButton ID="btnViewReceipt" runat="server" CommandName="ViewReceipt" Text="View Receipt" Visible="false" />
                            </ItemTemplate>
                        </asp:TemplateField>
                    </Columns>
                </asp:GridView>
                <uc:GenericPopup ID="myModalPopup" runat="server" />
            </ContentTemplate>
        </asp:UpdatePanel>
        <asp:UpdateProgress ID="UpdateProgress1" runat="server" AssociatedUpdatePanelID="UpdatePanel1">
            <ProgressTemplate>Loading...</ProgressTemplate>
        </asp:UpdateProgress>
    </form>
</body>
</html>
