<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="credit_rule_manager.aspx.vb" Inherits="credit_rule_manager" MasterPageFile="~/site_main.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Label ID="Label1" runat="server" Text="show:" />
    <asp:DropDownList ID="DropDownList_Profile_Status" runat="server" AutoPostBack="true">
        <asp:ListItem>all</asp:ListItem>
        <asp:ListItem>active</asp:ListItem>
        <asp:ListItem>inactive</asp:ListItem>
    </asp:DropDownList>
    <asp:LinkButton ID="LinkButton1" runat="server" Text="new" />
    <%-- Mono's DataGrid pages only an ICollection and takes the typed table the code binds as a plain IEnumerable, so it is bound through its view. --%>
    <asp:DataGrid ID="DataGridService" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" DataSource='<%# DataGridService.DataSource.DefaultView %>'>
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="id" HeaderText="id" />
            <asp:BoundColumn DataField="mask" HeaderText="mask" />
            <asp:BoundColumn DataField="credit" HeaderText="credit" />
            <asp:BoundColumn DataField="is_rule_active" HeaderText="active" />
            <asp:BoundColumn DataField="note" HeaderText="note" />
            <asp:TemplateColumn>
                <ItemTemplate>
                    <asp:LinkButton ID="LinkButtonEdit" runat="server" CommandName="edit" CommandArgument='<%# Eval("id") %>' Text="edit" />
                    <asp:LinkButton ID="LinkButtonRemove" runat="server" CommandName="remove" CommandArgument='<%# Eval("id") %>' Text="remove" />
                </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
</asp:Content>
