<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="profile.aspx.vb" Inherits="profile" MasterPageFile="~/site.Master" Title="Mobile profile" %>
<asp:Content ID="Content1" ContentPlaceHolderID="body" runat="server">
<table>
<tr><td><asp:Label ID="LabelLoginName" runat="server" Text="Login name" /></td>
<td><asp:DropDownList ID="DropDownListLoginName" runat="server" AutoPostBack="True" /></td></tr>
<tr><td><asp:Label ID="LabelGroup" runat="server" Text="Groups" /></td>
<td><asp:CheckBoxList ID="CheckBoxListGroups" runat="server" /></td></tr>
<tr><td></td><td><asp:CheckBox ID="CheckboxCounterBound" runat="server" Text="Counter bound" />
<asp:CheckBox ID="CheckBoxIsDisableProfile" runat="server" Text="Disable profile" /></td></tr>
<tr><td><asp:Label ID="LabelUserName" runat="server" Text="User name" /></td>
<td><asp:TextBox ID="TextBoxUserName" runat="server" /></td></tr>
<tr><td><asp:Label ID="LabelAddress" runat="server" Text="Address" /></td>
<td><asp:TextBox ID="TextBoxAddress" runat="server" /></td></tr>
<tr><td><asp:Label ID="LabelPhone" runat="server" Text="Phone" /></td>
<td><asp:TextBox ID="TextBoxPhone" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label1" runat="server" Text="Fax" /></td>
<td><asp:TextBox ID="TextBoxFax" runat="server" /></td></tr>
<tr><td><asp:Label ID="LabelEmail" runat="server" Text="E mail" /></td>
<td><asp:TextBox ID="TextBoxEmail" runat="server" />
<asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="TextBoxEmail" ValidationExpression="\w+([-+.]\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ErrorMessage="invalid e mail address" /></td></tr>
<tr><td><asp:Label ID="LabelMobile" runat="server" Text="Mobile" /></td>
<td><asp:TextBox ID="TextBoxMobile" runat="server" /></td></tr>
<tr><td><asp:Label ID="LabelProfileExpire" runat="server" Text="Profile expires after" /></td>
<td><asp:DropDownList ID="DropDownListProfileExpire" runat="server">
<asp:ListItem>10 days</asp:ListItem>
<asp:ListItem>15 days</asp:ListItem>
<asp:ListItem>1 month</asp:ListItem>
<asp:ListItem>6 months</asp:ListItem>
<asp:ListItem>1 year</asp:ListItem>
</asp:DropDownList></td></tr>
<tr><td><asp:Label ID="Label2" runat="server" Text="Messages used" /></td>
<td><asp:TextBox ID="TextBoxSMSCount" runat="server" />
<asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="TextBoxSMSCount" ValidationExpression="\d+" ErrorMessage="a number" /></td></tr>
<tr><td><asp:Label ID="Label3" runat="server" Text="Messages allowed" /></td>
<td><asp:DropDownList ID="DropDownListAllowMessage" runat="server">
<asp:ListItem>10</asp:ListItem>
<asp:ListItem>20</asp:ListItem>
<asp:ListItem>50</asp:ListItem>
<asp:ListItem>100</asp:ListItem>
<asp:ListItem>500</asp:ListItem>
</asp:DropDownList></td></tr>
<tr><td></td><td><asp:Button ID="ButtonUpdate" runat="server" Text="Update Profile" /></td></tr>
</table>
</asp:Content>
