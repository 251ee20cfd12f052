<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="group_manager.aspx.vb" Inherits="group_manager" MasterPageFile="~/site.Master" Title="Group manager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="body" runat="server">
<asp:Label ID="Label4" runat="server" Text="Group type" />
<asp:DropDownList ID="DropDownListGroupType" runat="server" AutoPostBack="True">
<asp:ListItem>All</asp:ListItem>
<asp:ListItem>Public</asp:ListItem>
<asp:ListItem>Personal</asp:ListItem>
</asp:DropDownList>
<asp:DataGrid ID="DataGridService" runat="server" AllowPaging="True" AutoGenerateColumns="False" DataSource="<%# ServiceDs %>" DataMember="tbl_group">
<Columns>
<asp:BoundColumn DataField="group_id" HeaderText="Group id" />
<asp:BoundColumn DataField="group_type" HeaderText="Type" />
<asp:BoundColumn DataField="group_name" HeaderText="Name" />
<asp:BoundColumn DataField="is_disable_group" HeaderText="Disabled" />
<asp:TemplateColumn>
<ItemTemplate>
<asp:LinkButton ID="LinkButtonEdit" runat="server" CommandName="edit" CommandArgument='<%# Eval("group_id") %>' Text="edit" />
<asp:LinkButton ID="LinkButtonRemove" runat="server" CommandName="remove" CommandArgument='<%# Eval("group_id") %>' Text="remove" />
</ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</asp:Content>
