<%@ Page Title="" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="LoginCliente.aspx.vb" Inherits="LorveTo.LoginCliente" %>
<%-- Login: the form lives in the rwLogin window; rwDlgMsg shows the errors that LoginCliente.aspx.vb sets; rwWait shows while the login posts. --%>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
        <script>
            function rbDlgMsgConferma_Clicked(sender, args) { $find('rwDlgMsg').close(); }
            function rbConferma_Clicked(sender, args) { $find('rwWait').show(); }
        </script>
    </telerik:RadCodeBlock>
    <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
    <telerik:RadAjaxLoadingPanel ID="RadAjaxLoadingPanel1" runat="server" />
    <telerik:RadWindow ID="rwDlgMsg" runat="server" Width="420px">
        <div class="dlg">
            <asp:Image ID="imgDlgMsg" runat="server" ImageUrl="~/Images/Dialogs/Info48.png" Width="48px" Height="48px" AlternateText="" />
            <telerik:RadLabel ID="lblDlgMsg" runat="server" />
        </div>
        <div class="dlgButtons">
            <telerik:RadButton ID="rbDlgMsgConferma" runat="server" Text="OK" AutoPostBack="false" OnClientClicked="rbDlgMsgConferma_Clicked" />
        </div>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwWait" runat="server" Width="220px" Behaviors="None">
        <asp:Panel ID="Panel1" runat="server">
            <telerik:RadLabel ID="lblWaitMsg" runat="server" Text="&#8987; ..." />
        </asp:Panel>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwLogin" runat="server" Title="Login" Width="380px" VisibleOnPageLoad="true" Modal="false" Behaviors="None">
        <asp:Panel ID="Panel2" runat="server" CssClass="login">
            <asp:Image ID="img" runat="server" ImageUrl="~/Images/LogoLogin.png" AlternateText="" />
            <table>
                <tr>
                    <td><telerik:RadLabel ID="lblUserName" runat="server" AssociatedControlID="txtUserName" /></td>
                    <td><telerik:RadTextBox ID="txtUserName" runat="server" Width="200px" /></td>
                </tr>
                <tr>
                    <td><telerik:RadLabel ID="lblUserPwd" runat="server" AssociatedControlID="txtUserPwd" /></td>
                    <td><telerik:RadTextBox ID="txtUserPwd" runat="server" TextMode="Password" Width="200px" /></td>
                </tr>
            </table>
            <div class="dlgButtons">
                <telerik:RadButton ID="rbConferma" runat="server" OnClientClicked="rbConferma_Clicked" />
            </div>
        </asp:Panel>
    </telerik:RadWindow>
</asp:Content>
