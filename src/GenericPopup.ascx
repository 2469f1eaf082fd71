<%@ Control AutoEventWireup="false" Inherits="GenericPopup" %>
<asp:Panel ID="pnlPopup" runat="server" Visible="false" CssClass="popupBackground">
    <div class="popup">
        <asp:Label ID="lblTitle" runat="server" CssClass="popupTitle" />
        <asp:Label ID="lblMessage" runat="server" CssClass="popupMessage" />
        <asp:Button ID="btnYes" runat="server" Text="Yes" />
        <asp:Button ID="btnNo" runat="server" Text="No" />
    </div>
</asp:Panel>
