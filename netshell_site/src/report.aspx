<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="report.aspx.vb" Inherits="report" MasterPageFile="~/site_main.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:TextBox ID="TextBoxReports" runat="server" TextMode="MultiLine" ReadOnly="true" Rows="20" Columns="80" />
</asp:Content>
