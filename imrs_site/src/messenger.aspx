<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="messenger.aspx.vb" Inherits="messenger" MasterPageFile="~/site.Master" Title="Messenger" %>
<asp:Content ID="Content1" ContentPlaceHolderID="body" runat="server">
<asp:TextBox ID="TextBoxMailBox" runat="server" TextMode="MultiLine" Rows="15" Columns="70" ReadOnly="True" /><br />
<asp:TextBox ID="TextBoxMessage" runat="server" Columns="60" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TextBoxMessage" ErrorMessage="*" />
<asp:Button ID="ButtonSend" runat="server" Text="Send" />
</asp:Content>
