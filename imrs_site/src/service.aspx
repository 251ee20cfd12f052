<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="service.aspx.vb" Inherits="_service" MasterPageFile="~/site.Master" Title="Service" %>
<asp:Content ContentPlaceHolderID="body" runat="server">
    <table>
        <tr>
            <td><asp:Label ID="Label_service_type" runat="server" Text="Service type" /></td>
            <td><asp:DropDownList ID="DropDownList_Service_Type" runat="server" AutoPostBack="true">
                    <asp:ListItem>General</asp:ListItem>
                    <asp:ListItem>Request</asp:ListItem>
                    <asp:ListItem>Proposal</asp:ListItem>
                    <asp:ListItem>Broadcast/Forward</asp:ListItem>
                </asp:DropDownList>
                <asp:CheckBox ID="CheckBox_Is_disable_service" runat="server" Text="Disable service" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="Label_service_rule" runat="server" Text="Service rule" /></td>
            <td><asp:DropDownList ID="DropDownList_Service_Rule" runat="server" AutoPostBack="true" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="Label_Name" runat="server" Text="Name" /></td>
            <td><asp:TextBox ID="TextBox_Service_Name" runat="server" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="Label1" runat="server" Text="Description" /></td>
            <td><asp:TextBox ID="TextBox_description" runat="server" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="Label2" runat="server" Text="Category" /></td>
            <td><asp:TextBox ID="TextBox_Category" runat="server" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="Label3" runat="server" Text="Login required" /></td>
            <td><asp:RadioButtonList ID="RadioButtonListLogin" runat="server" RepeatDirection="Horizontal">
                    <asp:ListItem Value="true" Selected="True">Yes</asp:ListItem>
                    <asp:ListItem Value="false">No</asp:ListItem>
                </asp:RadioButtonList></td>
        </tr>
    </table>
    <asp:MultiView ID="MultiViewService" runat="server" ActiveViewIndex="0">
        <asp:View ID="View1" runat="server">
            <asp:Label ID="Label6" runat="server" Text="Keywords" />
            <asp:TextBox ID="TextBox_KeywordV1" runat="server" Width="300" /><br />
            <asp:Label ID="Label5" runat="server" Text="Return message" />
            <asp:TextBox ID="TextBox_Return_Message" runat="server" TextMode="MultiLine" Width="300" />
        </asp:View>
        <asp:View ID="View2" runat="server">
            <asp:Label ID="Label7" runat="server" Text="Keywords" />
            <asp:TextBox ID="TextBox_KeywordV2" runat="server" Width="300" /><br />
            <asp:Label ID="Label8" runat="server" Text="Server address by" />
            <asp:DropDownList ID="DropDownList_Server_Address_by" runat="server">
                <asp:ListItem>Host Name</asp:ListItem>
                <asp:ListItem>IP Address</asp:ListItem>
            </asp:DropDownList><br />
            <asp:Label ID="Label11" runat="server" Text="Server address" />
            <asp:TextBox ID="TextBox_Server_Address" runat="server" /><br />
            <asp:Label ID="Label10" runat="server" Text="Server port" />
            <asp:TextBox ID="TextBox_Server_Port" runat="server" /><br />
            <asp:Label ID="Label12" runat="server" Text="Service user" />
            <asp:TextBox ID="TextBox_Service_User" runat="server" /><br />
            <asp:Label ID="Label9" runat="server" Text="User password" />
            <asp:TextBox ID="TextBox_Service_User_Password" runat="server" />
        </asp:View>
        <asp:View ID="View3" runat="server">
            <asp:Label ID="Label13" runat="server" Text="Keywords" />
            <asp:TextBox ID="TextBox_KeywordV3" runat="server" Width="300" /><br />
            <asp:Label ID="Label14" runat="server" Text="Item name" />
            <asp:TextBox ID="TextBox_Item_name" runat="server" /><br />
            <asp:Label ID="Label_V5" runat="server" Text="Current rate" />
            <asp:TextBox ID="TextBox_Current_rate" runat="server" />
            <asp:RadioButtonList ID="RadioButtonList_Proposal_Type" runat="server" RepeatDirection="Horizontal">
                <asp:ListItem>buy</asp:ListItem>
                <asp:ListItem>sell</asp:ListItem>
            </asp:RadioButtonList>
        </asp:View>
        <asp:View ID="View4" runat="server">
            <asp:Label ID="Label4" runat="server" Text="Triggered by" />
            <asp:RadioButtonList ID="RadioButtonList_Keyword_Number" runat="server" RepeatDirection="Horizontal" AutoPostBack="true">
                <asp:ListItem>Keyword</asp:ListItem>
                <asp:ListItem>Mobile Number</asp:ListItem>
            </asp:RadioButtonList>
            <asp:Label ID="Label15" runat="server" Text="Keyword" />
            <asp:TextBox ID="TextBox_Keyword_mobile_number" runat="server" Width="300" /><br />
            <asp:Label ID="Label16" runat="server" Text="Forward to" />
            <asp:RadioButtonList ID="RadioButtonListForward_Type" runat="server" RepeatDirection="Horizontal" AutoPostBack="true">
                <asp:ListItem>All Users</asp:ListItem>
                <asp:ListItem>Group</asp:ListItem>
                <asp:ListItem>E mail Address</asp:ListItem>
                <asp:ListItem>Mobile Number</asp:ListItem>
            </asp:RadioButtonList>
            <asp:MultiView ID="MultiViewFW" runat="server">
                <asp:View ID="group" runat="server">
                    <asp:Label ID="Label17" runat="server" Text="Groups" />
                    <asp:CheckBoxList ID="ChklstGroups" runat="server" />
                </asp:View>
                <asp:View ID="mobile" runat="server">
                    <asp:Label ID="Label18" runat="server" Text="Mobile number" />
                    <asp:TextBox ID="TextBox_mobile_number_mv_mobile" runat="server" />
                </asp:View>
                <asp:View ID="email" runat="server">
                    <asp:Label ID="Label19" runat="server" Text="E mail address" />
                    <asp:TextBox ID="TextBox_EmailAddress_mv_email" runat="server" />
                </asp:View>
            </asp:MultiView>
        </asp:View>
    </asp:MultiView>
    <asp:Button ID="ButtonUpdate" runat="server" Text="Update Service" />
</asp:Content>
