<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="forward_manager.aspx.vb" Inherits="forward_manager" MasterPageFile="~/site.Master" Title="Forward manager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="body" runat="server">
<table>
<tr><td><asp:Label ID="LabelServiceRule" runat="server" Text="Service" /></td>
<td><asp:DropDownList ID="DropDownListServiceRule" runat="server" AutoPostBack="True" /></td></tr>
<tr><td><asp:Label ID="Label4" runat="server" Text="Auto forward" /></td>
<td><asp:CheckBox ID="CheckBoxIsDisableAutoForward" runat="server" Text="Disable auto forward" /></td></tr>
<tr><td><asp:Label ID="Label1" runat="server" Text="Forward rule" /></td>
<td><asp:DropDownList ID="DropDownListForwardRule" runat="server">
<asp:ListItem>Never</asp:ListItem>
<asp:ListItem>Hourly</asp:ListItem>
<asp:ListItem>Daily</asp:ListItem>
<asp:ListItem>Weekly</asp:ListItem>
</asp:DropDownList></td></tr>
<tr><td><asp:Label ID="Label2" runat="server" Text="Time bound" /></td>
<td><asp:RadioButtonList ID="RadioButtonListTimeBound" runat="server" RepeatDirection="Horizontal">
<asp:ListItem Value="true">Yes</asp:ListItem>
<asp:ListItem Value="false">No</asp:ListItem>
</asp:RadioButtonList></td></tr>
<tr><td><asp:Label ID="Label3" runat="server" Text="Forward to groups" /></td>
<td><asp:CheckBoxList ID="CheckBoxListGroups" runat="server" /></td></tr>
<tr><td></td><td><asp:Button ID="ButtonUpdate" runat="server" Text="Update" /></td></tr>
</table>
</asp:Content>
