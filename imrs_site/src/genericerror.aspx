<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="genericerror.aspx.vb" Inherits="genericerror" MasterPageFile="~/site.Master" Title="Error" %>
<asp:Content ContentPlaceHolderID="body" runat="server">
    <h3>Sorry, an error occurred</h3>
    <p>The request could not be completed. Please go back and try again, or <a href="login.aspx">sign in</a> again.</p>
</asp:Content>
