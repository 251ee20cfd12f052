<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="register.aspx.vb" Inherits="register" MasterPageFile="~/site.Master" Title="Registration" %>
<asp:Content ContentPlaceHolderID="body" runat="server">
    <h3><asp:Label ID="Label_user_registration" runat="server" /></h3>
    <asp:Label ID="Label_message" runat="server" ForeColor="Red" />
    <table>
        <tr>
            <td><asp:Label ID="LabelLogin" runat="server" Text="User name" /></td>
            <td><asp:TextBox ID="TextBox_User_Name" runat="server" />
                <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TextBox_User_Name" ErrorMessage="*" Display="Dynamic" />
                <asp:RegularExpressionValidator ID="RegularExpressionValidator_User" runat="server" ControlToValidate="TextBox_User_Name" ErrorMessage="enter a valid e-mail address" Display="Dynamic" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="Label_Password" runat="server" Text="Password" /></td>
            <td><asp:TextBox ID="TextBox_Password" runat="server" TextMode="Password" />
                <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="TextBox_Password" ErrorMessage="*" Display="Dynamic" />
                <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="TextBox_Password" Display="Dynamic" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="Label2" runat="server" Text="Retype password" /></td>
            <td><asp:TextBox ID="TextBox_retype_password" runat="server" TextMode="Password" />
                <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="TextBox_retype_password" ErrorMessage="*" Display="Dynamic" />
                <asp:CompareValidator ID="CompareValidator1" runat="server" ControlToValidate="TextBox_retype_password" ControlToCompare="TextBox_Password" ErrorMessage="passwords do not match" Display="Dynamic" /></td>
        </tr>
    </table>
    <asp:Button ID="Button_register" runat="server" Text="Register" />
</asp:Content>
