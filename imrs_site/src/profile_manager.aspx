<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="profile_manager.aspx.vb" Inherits="profile_manager" MasterPageFile="~/site.Master" Title="Profile manager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="body" runat="server">
<asp:Label ID="Label1" runat="server" Text="Profile type" />
<asp:DropDownList ID="DropDownList_Profile_type" runat="server" AutoPostBack="True">
<asp:ListItem>Web</asp:ListItem>
<asp:ListItem>Mobile</asp:ListItem>
</asp:DropDownList>
<asp:DataGrid ID="DataGridService" runat="server" AllowPaging="True" AutoGenerateColumns="False">
<Columns>
<asp:BoundColumn DataField="login_name" HeaderText="Login name" />
<asp:TemplateColumn>
<ItemTemplate>
<asp:LinkButton ID="LinkButtonEdit" runat="server" CommandName="edit" CommandArgument='<%# Eval("key") %>' Text='<%# Eval("cmd") %>' />
<asp:LinkButton ID="LinkButtonRemove" runat="server" CommandName="remove" CommandArgument='<%# Eval("key") %>' Text="remove" />
</ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</asp:Content>
