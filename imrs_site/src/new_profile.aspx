<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="new_profile.aspx.vb" Inherits="new_profile" MasterPageFile="~/site.Master" Title="New profile" %>
<asp:Content ContentPlaceHolderID="body" runat="server">
    <asp:Label ID="LabelMSG" runat="server" />
</asp:Content>
