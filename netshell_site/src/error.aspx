<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/site_main.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <p>An error occurred: <b><%= Server.HtmlEncode(Request.QueryString("description")) %></b></p>
    <p>Page: <%= Server.HtmlEncode(Request.QueryString("url")) %></p>
</asp:Content>
