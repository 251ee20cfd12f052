<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="Service_keyword.aspx.vb" Inherits="service_keyword" MasterPageFile="~/site.Master" Title="Service keywords" %>
<asp:Content ContentPlaceHolderID="body" runat="server">
    <asp:DataGrid ID="DataGridService" runat="server" DataSource='<%# ServiceDs %>' DataMember="tbl_service" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" CellPadding="3">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="service_name" HeaderText="Service" />
            <asp:BoundColumn DataField="service_type" HeaderText="Type" />
            <asp:BoundColumn DataField="keyword_number" HeaderText="Keywords" />
            <asp:BoundColumn DataField="service_description" HeaderText="Description" />
        </Columns>
    </asp:DataGrid>
</asp:Content>
