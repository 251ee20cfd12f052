<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="login.aspx.vb" Inherits="_login" MasterPageFile="~/site.Master" Title="Sign in" %>
<asp:Content ContentPlaceHolderID="body" runat="server">
    <asp:Panel ID="Panel1" runat="server">
        <asp:Label ID="Msg" runat="server" ForeColor="Red" />
        <asp:Login ID="Login1" runat="server" TitleText="Sign in" DisplayRememberMe="true" />
    </asp:Panel>
</asp:Content>
