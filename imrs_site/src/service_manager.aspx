<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="service_manager.aspx.vb" Inherits="manager_service" MasterPageFile="~/site.Master" Title="Services" %>
<asp:Content ContentPlaceHolderID="body" runat="server">
    <asp:Label ID="Label4" runat="server" Text="Service type" />
    <asp:DropDownList ID="DropDownListServiceType" runat="server" AutoPostBack="true">
        <asp:ListItem>All</asp:ListItem>
        <asp:ListItem>General</asp:ListItem>
        <asp:ListItem>Request</asp:ListItem>
        <asp:ListItem>Proposal</asp:ListItem>
        <asp:ListItem>Broadcast/Forward</asp:ListItem>
    </asp:DropDownList>
    <a href="service.aspx?new_service=general">New service</a>
    <asp:DataGrid ID="DataGridService" runat="server" DataSource='<%# ServiceDs %>' DataMember="tbl_service" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" CellPadding="3">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="service_rule" HeaderText="Rule" />
            <asp:BoundColumn DataField="service_type" HeaderText="Type" />
            <asp:BoundColumn DataField="service_name" HeaderText="Name" />
            <asp:BoundColumn DataField="keyword_number" HeaderText="Keyword / number" />
            <asp:BoundColumn DataField="is_disable_service" HeaderText="Disabled" />
            <asp:TemplateColumn>
                <ItemTemplate>
                    <asp:LinkButton runat="server" CommandName="edit" CommandArgument='<%# Eval("service_rule") %>' Text="edit" />
                    <asp:LinkButton runat="server" CommandName="remove" CommandArgument='<%# Eval("service_rule") %>' Text="remove" OnClientClick="return confirm('Remove this service?');" />
                </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:LinkButton ID="LinkButton_Disable_service" runat="server" Visible="false" />
    <asp:CheckBox ID="CheckBox1" runat="server" Visible="false" />
</asp:Content>
