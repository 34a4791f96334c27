<%@ Page Title="" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="OrdiniClienti.aspx.vb" Inherits="LorveTo.OrdiniClienti" %>
<%-- Orders list. The toolbar is handled here on the client (nothing posts back): New, Edit (selected row), Close.
     Paging posts back to the grid (OrdiniClienti.aspx.vb loads one page per request). --%>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
        <script>
            function tbMain_ButtonClicking(sender, args) {
                args.set_cancel(true);
                switch (args.get_item().get_value()) {
                    case 'New':
                        if ($find('rgDestinazioni').rowCount() > 0) { $find('rwDestinazioni').show(); break; }
                        var d = <%= IDClienteFattDest %>;
                        location.href = 'OrdineCliente.aspx' + (d != -1 ? '?IDClienteFattDest=' + d : '');
                        break;
                    case 'Edit':
                        var k = $find('rgOrdini').selectedKey();
                        if (k) { location.href = 'OrdineCliente.aspx?ID=' + encodeURIComponent(k); break; }
                        Rad.el('lblDlgWarn').innerHTML = Rad.val('hfMsg_WarnSelOrdineEdit');
                        $find('rwDlgWarn').show();
                        break;
                    case 'Close':
                        location.href = '../LoginCliente.aspx';
                        break;
                }
            }
            function rbDlgWarnConferma_Clicked(sender, args) { $find('rwDlgWarn').close(); }
            function rbSelCliFattDestOK_Clicked(sender, args) {
                var k = $find('rgDestinazioni').selectedKey();
                if (k) location.href = 'OrdineCliente.aspx?IDClienteFattDest=' + encodeURIComponent(k);
            }
            function rbSelCliFattDestClose_Clicked(sender, args) { $find('rwDestinazioni').close(); }
        </script>
    </telerik:RadCodeBlock>
    <telerik:RadWindow ID="rwDlgWarn" runat="server" Width="420px">
        <div class="dlg">
            <asp:Image ID="imgDlgWarn" runat="server" ImageUrl="~/Images/Dialogs/Warning48.png" Width="48px" Height="48px" AlternateText="" />
            <telerik:RadLabel ID="lblDlgWarn" runat="server" />
        </div>
        <div class="dlgButtons">
            <telerik:RadButton ID="rbDlgWarnConferma" runat="server" Text="OK" AutoPostBack="false" OnClientClicked="rbDlgWarnConferma_Clicked" />
        </div>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwDestinazioni" runat="server" Width="640px">
        <telerik:RadGrid ID="rgDestinazioni" runat="server">
            <MasterTableView DataKeyNames="IDClienteFattDest">
                <Columns>
                    <telerik:GridBoundColumn UniqueName="Descrizione" DataField="Descrizione" />
                    <telerik:GridBoundColumn UniqueName="IndirizzoCompleto" DataField="IndirizzoCompleto" />
                </Columns>
            </MasterTableView>
        </telerik:RadGrid>
        <div class="dlgButtons">
            <telerik:RadButton ID="rbSelCliFattDestOK" runat="server" Text="OK" AutoPostBack="false" OnClientClicked="rbSelCliFattDestOK_Clicked" />
            <telerik:RadButton ID="rbSelCliFattDestClose" runat="server" Text="Close" AutoPostBack="false" OnClientClicked="rbSelCliFattDestClose_Clicked" />
        </div>
    </telerik:RadWindow>
    <asp:Label ID="lblPageTitle" runat="server" CssClass="pageTitle" />
    <telerik:RadToolBar ID="tbMain" runat="server" OnClientButtonClicking="tbMain_ButtonClicking">
        <telerik:RadToolBarButton ID="i0" runat="server" Value="New" Text="New" />
        <telerik:RadToolBarButton ID="i1" runat="server" Value="Edit" Text="Edit" />
        <telerik:RadToolBarButton ID="i2" runat="server" IsSeparator="true" />
        <telerik:RadToolBarButton ID="i3" runat="server" Value="Close" Text="Close" />
    </telerik:RadToolBar>
    <telerik:RadGrid ID="rgOrdini" runat="server" AllowPaging="true" AllowCustomPaging="true" PageSize="10">
        <MasterTableView DataKeyNames="IDDocVendTestata">
            <Columns>
                <telerik:GridBoundColumn UniqueName="DescrStato" DataField="DescrStato" />
                <telerik:GridNumericColumn UniqueName="Numero" DataField="Numero" />
                <telerik:GridBoundColumn UniqueName="Data" DataField="Data" DataFormatString="{0:d}" />
                <telerik:GridBoundColumn UniqueName="DataConsegna" DataField="DataCons" DataFormatString="{0:d}" />
                <telerik:GridBoundColumn UniqueName="ClienteDest_Descrizione" DataField="ClienteDest_Descrizione" />
                <telerik:GridNumericColumn UniqueName="Imponibile" DataField="Imponibile" DataFormatString="{0:N2}" />
                <telerik:GridNumericColumn UniqueName="Imposta" DataField="Imposta" DataFormatString="{0:N2}" />
                <telerik:GridNumericColumn UniqueName="Totale" DataField="Totale" DataFormatString="{0:N2}" />
            </Columns>
        </MasterTableView>
    </telerik:RadGrid>
</asp:Content>
