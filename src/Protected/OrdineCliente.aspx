<%@ Page Title="" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="OrdineCliente.aspx.vb" Inherits="LorveTo.OrdineCliente" %>
<%-- Order form. Save, Confirm, Print and Close post back to rtbMain_ButtonClick; Close first asks in rwDlgQuestion
     when the grid has unsaved edits. The filter panel's values go into the grid's hidden filter row before every
     submit; Enter in a filter box, or a change of a list or of the check box, posts back. --%>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
        <script>
            // Filter panel field, grid column it filters, filter function.
            var panelFilters = [
                ['txtToolBarFilterCodArt', 'CodArt', 'Contains'],
                ['txtToolBarFilterCodCassa', 'CodCassa', 'Contains'],
                ['txtToolBarFilterDescrArt', 'DescrArt', 'Contains'],
                ['chkToolBarFilterSoloArtOrdinati', 'FLOrdinato', 'EqualTo'],
                ['ddlToolBarFilterReparto', 'DescrRepProd', 'EqualTo'],
                ['ddlToolBarFilterCategoria', 'DescrCategoria', 'EqualTo'],
                ['ddlToolBarFilterClasse', 'DescrClasse', 'EqualTo'],
                ['ddlToolBarFilterSottoClasse', 'DescrSottoClasse', 'EqualTo']];
            function panelValue(e) {
                if (e.type == 'checkbox') return e.checked ? 'True' : '';
                if (e.tagName == 'SELECT') return e.selectedIndex > 0 ? e.options[e.selectedIndex].text : '';
                return e.value.trim();
            }
            Rad.onSubmit(function () {
                var g = $find('rgOrdine');
                for (var i = 0; i < panelFilters.length; i++) {
                    var e = Rad.el(panelFilters[i][0]);
                    if (e && g) g.setFilter(panelFilters[i][1], panelValue(e), panelFilters[i][2]);
                }
            });
            function clearSelect(id) { var e = Rad.el(id); if (e) e.selectedIndex = 0; }
            function ribFilterClear_Clicked(sender, args) {
                for (var i = 0; i < panelFilters.length; i++) {
                    var e = Rad.el(panelFilters[i][0]);
                    if (!e) continue;
                    if (e.type == 'checkbox') e.checked = false; else if (e.tagName == 'SELECT') e.selectedIndex = 0; else e.value = '';
                }
            }
            // The lists cascade on the server: a new category empties class and subclass, a new class the subclass.
            function ddlCategoria_Changed(sender, args) { clearSelect('ddlToolBarFilterClasse'); clearSelect('ddlToolBarFilterSottoClasse'); }
            function ddlClasse_Changed(sender, args) { clearSelect('ddlToolBarFilterSottoClasse'); }
            document.addEventListener('keydown', function (ev) {
                if (ev.key != 'Enter' || ev.target.tagName != 'INPUT') return;
                ev.preventDefault();
                if (ev.target.closest('.rpb')) __doPostBack('', '');
            });
            document.addEventListener('DOMContentLoaded', function () {
                if (Rad.val('hfEnableEdit') != '1') $find('rgOrdine').setEditable(false);
            });
            function rtbMain_ButtonClicking(sender, args) {
                var op = args.get_item().get_value();
                if (op == 'Close' && $find('rgOrdine').isDirty()) {
                    args.set_cancel(true);
                    Rad.el('hfOpOnClose').value = op;
                    Rad.el('lblDlgQuestion').innerHTML = Rad.val('hfMsg_WarnOrdineModificheNonSalvate');
                    $find('rwDlgQuestion').show();
                }
            }
            function rbDlgQuestionYes_Clicked(sender, args) {
                $find('rwDlgQuestion').close();
                $find('rtbMain').postBack(Rad.val('hfOpOnClose'));
            }
            function rbDlgQuestionNo_Clicked(sender, args) {
                Rad.el('hfOpOnClose').value = '';
                $find('rwDlgQuestion').close();
            }
            function rbDlgMsgConferma_Clicked(sender, args) { $find('rwDlgMsg').close(); }
            function rbDlgWarnConferma_Clicked(sender, args) { $find('rwDlgWarn').close(); }
        </script>
    </telerik:RadCodeBlock>
    <asp:HiddenField ID="hfOpOnClose" runat="server" />
    <asp:HiddenField ID="hfEnableEdit" runat="server" Value="0" />
    <asp:HiddenField ID="hfIDOrdineTMP" runat="server" Value="0" />
    <asp:HiddenField ID="hfEnableOrdiniPezzi" runat="server" Value="0" />
    <asp:HiddenField ID="hfIDDocVendTestata" runat="server" Value="-1" />
    <asp:HiddenField ID="hfIDClienteFattDest" runat="server" Value="-1" />
    <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
    <telerik:RadAjaxLoadingPanel ID="RadAjaxLoadingPanel1" runat="server" />
    <telerik:RadAjaxLoadingPanel ID="RadAjaxLoadingPanel2" runat="server" />
    <telerik:RadWindow ID="rwDlgMsg" runat="server" Width="460px">
        <div class="dlg">
            <asp:Image ID="imgDlgMsg" runat="server" ImageUrl="~/Images/Dialogs/Info48.png" Width="48px" Height="48px" AlternateText="" />
            <telerik:RadLabel ID="lblDlgMsg" runat="server" />
        </div>
        <div class="dlgButtons">
            <telerik:RadButton ID="rbDlgMsgConferma" runat="server" Text="OK" AutoPostBack="false" OnClientClicked="rbDlgMsgConferma_Clicked" />
        </div>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwDlgWarn" runat="server" Width="420px">
        <div class="dlg">
            <asp:Image ID="imgDlgWarn" runat="server" ImageUrl="~/Images/Dialogs/Warning48.png" Width="48px" Height="48px" AlternateText="" />
            <telerik:RadLabel ID="lblDlgWarn" runat="server" />
        </div>
        <div class="dlgButtons">
            <telerik:RadButton ID="rbDlgWarnConferma" runat="server" Text="OK" AutoPostBack="false" OnClientClicked="rbDlgWarnConferma_Clicked" />
        </div>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwDlgQuestion" runat="server" Width="420px">
        <div class="dlg">
            <asp:Image ID="imgDlgQuestion" runat="server" ImageUrl="~/Images/Dialogs/Question48.png" Width="48px" Height="48px" AlternateText="" />
            <telerik:RadLabel ID="lblDlgQuestion" runat="server" />
        </div>
        <div class="dlgButtons">
            <telerik:RadButton ID="rbDlgQuestionYes" runat="server" Text="Yes" AutoPostBack="false" OnClientClicked="rbDlgQuestionYes_Clicked" />
            <telerik:RadButton ID="rbDlgQuestionNo" runat="server" Text="No" AutoPostBack="false" OnClientClicked="rbDlgQuestionNo_Clicked" />
        </div>
    </telerik:RadWindow>
    <asp:Label ID="lblPageTitle" runat="server" CssClass="pageTitle" />
    <telerik:RadToolBar ID="rtbMain" runat="server" OnClientButtonClicking="rtbMain_ButtonClicking">
        <telerik:RadToolBarButton ID="i0" runat="server" Value="Save" Text="Save" />
        <telerik:RadToolBarButton ID="i1" runat="server" Value="Confirm" Text="Confirm" />
        <telerik:RadToolBarButton ID="i2" runat="server" Value="Print" Text="Print" />
        <telerik:RadToolBarButton ID="i3" runat="server" IsSeparator="true" />
        <telerik:RadToolBarButton ID="i4" runat="server" Value="Close" Text="Close" />
    </telerik:RadToolBar>
    <telerik:RadPanelBar ID="rpbFiltro" runat="server">
        <telerik:RadPanelItem runat="server" Value="Filter" Text="Filter" Expanded="true">
            <div class="filters">
                <span class="f"><telerik:RadLabel ID="lbltoolBarFilterCodArt" runat="server" AssociatedControlID="txtToolBarFilterCodArt" />
                    <telerik:RadTextBox ID="txtToolBarFilterCodArt" runat="server" Width="90px" /></span>
                <span class="f"><telerik:RadLabel ID="lblToolBarFilterCodCassa" runat="server" AssociatedControlID="txtToolBarFilterCodCassa" />
                    <telerik:RadTextBox ID="txtToolBarFilterCodCassa" runat="server" Width="90px" /></span>
                <span class="f"><telerik:RadLabel ID="lblToolBarFilterDescrArt" runat="server" AssociatedControlID="txtToolBarFilterDescrArt" />
                    <telerik:RadTextBox ID="txtToolBarFilterDescrArt" runat="server" Width="160px" /></span>
                <span class="f"><telerik:RadCheckBox ID="chkToolBarFilterSoloArtOrdinati" runat="server" AutoPostBack="true" /></span>
                <telerik:RadImageButton ID="ribFilterClear" runat="server" Text="&#x2715;" ToolTip="Reset" OnClientClicked="ribFilterClear_Clicked" />
            </div>
            <div class="filters">
                <span class="f"><telerik:RadLabel ID="lblToolBarFilterReparto" runat="server" AssociatedControlID="ddlToolBarFilterReparto" />
                    <telerik:RadComboBox ID="ddlToolBarFilterReparto" runat="server" AutoPostBack="true" Width="170px" /></span>
                <span class="f"><telerik:RadLabel ID="lblToolBarFilterCategoria" runat="server" AssociatedControlID="ddlToolBarFilterCategoria" />
                    <telerik:RadComboBox ID="ddlToolBarFilterCategoria" runat="server" AutoPostBack="true" Width="170px" OnClientSelectedIndexChanged="ddlCategoria_Changed" /></span>
                <span class="f"><telerik:RadLabel ID="lblToolBarFilterClasse" runat="server" AssociatedControlID="ddlToolBarFilterClasse" />
                    <telerik:RadComboBox ID="ddlToolBarFilterClasse" runat="server" AutoPostBack="true" Width="170px" Enabled="false" OnClientSelectedIndexChanged="ddlClasse_Changed" /></span>
                <span class="f"><telerik:RadLabel ID="lblToolBarFilterSottoClasse" runat="server" AssociatedControlID="ddlToolBarFilterSottoClasse" />
                    <telerik:RadComboBox ID="ddlToolBarFilterSottoClasse" runat="server" AutoPostBack="true" Width="170px" Enabled="false" /></span>
            </div>
        </telerik:RadPanelItem>
    </telerik:RadPanelBar>
    <telerik:RadGrid ID="rgOrdine" runat="server" AllowFilteringByColumn="true">
        <MasterTableView DataKeyNames="IDArt" EditMode="Batch">
            <Columns>
                <telerik:GridBoundColumn UniqueName="IDArt" DataField="IDArt" Visible="false" ReadOnly="true" />
                <telerik:GridBoundColumn UniqueName="CodArt" DataField="CodArt" ReadOnly="true" />
                <telerik:GridBoundColumn UniqueName="CodCassa" DataField="CodCassa" Visible="false" ReadOnly="true" />
                <telerik:GridBoundColumn UniqueName="DescrArt" DataField="DescrArt" ReadOnly="true" />
                <telerik:GridNumericColumn UniqueName="QuantitaGiac" DataField="QuantitaGiac" DataFormatString="{0:N0}" ReadOnly="true" />
                <telerik:GridNumericColumn UniqueName="QtaMisuraGiac" DataField="QtaMisuraGiac" DataFormatString="{0:N3}" ReadOnly="true" />
                <telerik:GridNumericColumn UniqueName="AliquotaIVA" DataField="AliquotaIVA" DataFormatString="{0:N2}" ReadOnly="true" />
                <telerik:GridNumericColumn UniqueName="PezziImballo" DataField="PezziImballo" DataFormatString="{0:N0}" ReadOnly="true" />
                <telerik:GridNumericColumn UniqueName="PrezzoVend" DataField="PrezzoVend" DataFormatString="{0:N2}" ReadOnly="true" />
                <telerik:GridBoundColumn UniqueName="ScontoPerc" DataField="ScontoPerc" ReadOnly="true" />
                <telerik:GridNumericColumn UniqueName="PrezzoVendNetto" DataField="PrezzoVendNetto" DataFormatString="{0:N2}" ReadOnly="true" />
                <telerik:GridBoundColumn UniqueName="SiglaUM" DataField="SiglaUM" ReadOnly="true" />
                <telerik:GridNumericColumn UniqueName="Quantita" DataField="Quantita" ColumnEditorID="QuantitaNumericEditor" />
                <telerik:GridNumericColumn UniqueName="QtaMisura" DataField="QtaMisura" ColumnEditorID="QtaMisuraNumericEditor" />
                <telerik:GridNumericColumn UniqueName="Imponibile" DataField="Imponibile" DataFormatString="{0:N2}" ReadOnly="true" />
                <telerik:GridNumericColumn UniqueName="Imposta" DataField="Imposta" DataFormatString="{0:N2}" ReadOnly="true" />
                <telerik:GridNumericColumn UniqueName="Totale" DataField="Totale" DataFormatString="{0:N2}" ReadOnly="true" />
                <telerik:GridBoundColumn UniqueName="Nota" DataField="Nota" ColumnEditorID="TextEditor1" />
                <telerik:GridBoundColumn UniqueName="DescrRepProd" DataField="DescrRepProd" ReadOnly="true" />
                <telerik:GridBoundColumn UniqueName="DescrCategoria" DataField="DescrCategoria" ReadOnly="true" />
                <telerik:GridBoundColumn UniqueName="DescrClasse" DataField="DescrClasse" ReadOnly="true" />
                <telerik:GridBoundColumn UniqueName="DescrSottoClasse" DataField="DescrSottoClasse" ReadOnly="true" />
                <telerik:GridBoundColumn UniqueName="FLOrdinato" DataField="FLOrdinato" Visible="false" ReadOnly="true" />
            </Columns>
        </MasterTableView>
    </telerik:RadGrid>
    <telerik:GridNumericColumnEditor ID="QuantitaNumericEditor" runat="server" />
    <telerik:GridNumericColumnEditor ID="QtaMisuraNumericEditor" runat="server" />
    <telerik:GridTextBoxColumnEditor ID="TextEditor1" runat="server" />
    <div class="totals">
        <span><telerik:RadLabel ID="RadLabel1" runat="server" Text="Data consegna" AssociatedControlID="rdpDataConsegna" />
            <telerik:RadDatePicker ID="rdpDataConsegna" runat="server" /></span>
        <span><telerik:RadLabel ID="lblImponibile" runat="server" /> <telerik:RadLabel ID="lblValImponibile" runat="server" CssClass="val" /></span>
        <span><telerik:RadLabel ID="lblImposta" runat="server" /> <telerik:RadLabel ID="lblValImposta" runat="server" CssClass="val" /></span>
        <span><telerik:RadLabel ID="lblTotale" runat="server" /> <telerik:RadLabel ID="lblValTotale" runat="server" CssClass="val" /></span>
    </div>
</asp:Content>
