<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="group.aspx.vb" Inherits="group" MasterPageFile="~/site.Master" Title="Group" %>
<asp:Content ID="Content1" ContentPlaceHolderID="body" runat="server">
<table>
<tr><td><asp:Label ID="Label2" runat="server" Text="Group type" /></td>
<td><asp:DropDownList ID="DropDownListGroupType" runat="server" AutoPostBack="True">
<asp:ListItem>Public</asp:ListItem>
<asp:ListItem>Personal</asp:ListItem>
</asp:DropDownList>
<asp:CheckBox ID="CheckBoxIs_disable_group" runat="server" Text="Disable group" /></td></tr>
<tr><td><asp:Label ID="Label3" runat="server" Text="Group id" /></td>
<td><asp:DropDownList ID="DropDownListGroupId" runat="server" AutoPostBack="True" /></td></tr>
<tr><td><asp:Label ID="Label4" runat="server" Text="Group name" /></td>
<td><asp:TextBox ID="TextBoxGroupName" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label5" runat="server" Text="Subscribed services" /></td>
<td><asp:CheckBoxList ID="CheckBoxList_Service" runat="server" /></td></tr>
<tr><td></td><td><asp:Button ID="ButtonUpdate" runat="server" Text="Update Group" /></td></tr>
</table>
</asp:Content>
