<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="blocked_rule.aspx.vb" Inherits="blocked_rule" MasterPageFile="~/site_main.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <table>
        <tr>
            <td><asp:Label ID="LabelKey" runat="server" Text="rule:" /></td>
            <td><asp:DropDownList ID="DropDownListKey" runat="server" AutoPostBack="true" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="Label_User_Name" runat="server" Text="mask:" /></td>
            <td><asp:TextBox ID="TextBoxMsak" runat="server" />
                <asp:RequiredFieldValidator ID="RequiredFieldValidator_User_name" runat="server" ControlToValidate="TextBoxMsak" ErrorMessage="a mask is required" Display="Dynamic" />
                <asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="TextBoxMsak" ValidationExpression="[0-9+*?]+" ErrorMessage="digits, + and the wildcards * ? only" Display="Dynamic" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="Label1" runat="server" Text="active:" /></td>
            <td><asp:RadioButtonList ID="RadioButtonListIsActive" runat="server" RepeatDirection="Horizontal">
                    <asp:ListItem Value="true">true</asp:ListItem>
                    <asp:ListItem Value="false">false</asp:ListItem>
                </asp:RadioButtonList></td>
        </tr>
        <tr>
            <td><asp:Label ID="Label_Address" runat="server" Text="note:" /></td>
            <td><asp:TextBox ID="TextBoxNotes" runat="server" TextMode="MultiLine" Rows="3" /></td>
        </tr>
    </table>
    <asp:Button ID="Button_Register" runat="server" Text="save" />
    <asp:Label ID="Label_message" runat="server" />
</asp:Content>
