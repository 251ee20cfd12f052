<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="login.aspx.vb" Inherits="login" MasterPageFile="~/site.Master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Label ID="Label2" runat="server" Text="Sign in with your NetShell account." />
    <asp:Login ID="Login1" runat="server" UserNameLabelText="account:" PasswordLabelText="password:" LoginButtonText="sign in" TitleText="" FailureText="Wrong account or password." />
</asp:Content>
