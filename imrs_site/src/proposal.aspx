<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="proposal.aspx.vb" Inherits="proposal" MasterPageFile="~/site.Master" Title="Proposals" %>
<asp:Content ID="Content1" ContentPlaceHolderID="body" runat="server">
<table width="100%"><tr><td><asp:Label ID="Label1" runat="server" /></tr></table>
<asp:Label ID="Label2" runat="server" Text="Date" />
<asp:DropDownList ID="DropDownListDate" runat="server" AutoPostBack="True" />
<asp:Label ID="Label3" runat="server" Text="Item" />
<asp:DropDownList ID="DropDownListItem" runat="server" AutoPostBack="True" />
<asp:Label ID="Label4" runat="server" Text="User" />
<asp:DropDownList ID="DropDownListUser" runat="server" AutoPostBack="True" />
<asp:DataGrid ID="DataGridProposal" runat="server" AllowPaging="True" AutoGenerateColumns="False">
<Columns>
<asp:BoundColumn DataField="proposal_date_time" HeaderText="Date" />
<asp:BoundColumn DataField="proposal_type" HeaderText="Type" />
<asp:BoundColumn DataField="proposal_item" HeaderText="Item" />
<asp:BoundColumn DataField="proposal_rate" HeaderText="Rate" />
<asp:BoundColumn DataField="contect_person" HeaderText="User" />
</Columns>
</asp:DataGrid>
</asp:Content>
