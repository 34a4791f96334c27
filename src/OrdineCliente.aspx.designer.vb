Partial Public Class OrdineCliente

    '''<summary>
    '''Controllo RadCodeBlock1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents RadCodeBlock1 As Global.Telerik.Web.UI.RadCodeBlock

    '''<summary>
    '''Controllo hfOpOnClose.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents hfOpOnClose As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Controllo hfEnableEdit.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents hfEnableEdit As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Controllo hfIDOrdineTMP.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents hfIDOrdineTMP As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Controllo hfEnableOrdiniPezzi.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents hfEnableOrdiniPezzi As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Controllo hfIDDocVendTestata.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents hfIDDocVendTestata As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Controllo hfIDClienteFattDest.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents hfIDClienteFattDest As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Controllo RadAjaxManager1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents RadAjaxManager1 As Global.Telerik.Web.UI.RadAjaxManager

    '''<summary>
    '''Controllo RadAjaxLoadingPanel1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents RadAjaxLoadingPanel1 As Global.Telerik.Web.UI.RadAjaxLoadingPanel

    '''<summary>
    '''Controllo RadAjaxLoadingPanel2.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents RadAjaxLoadingPanel2 As Global.Telerik.Web.UI.RadAjaxLoadingPanel

    '''<summary>
    '''Controllo rwDlgMsg.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rwDlgMsg As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo imgDlgMsg.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents imgDlgMsg As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controllo lblDlgMsg.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblDlgMsg As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo rbDlgMsgConferma.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rbDlgMsgConferma As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo rwDlgWarn.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rwDlgWarn As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo imgDlgWarn.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents imgDlgWarn As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controllo lblDlgWarn.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblDlgWarn As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo rbDlgWarnConferma.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rbDlgWarnConferma As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo rwDlgQuestion.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rwDlgQuestion As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo imgDlgQuestion.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents imgDlgQuestion As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controllo lblDlgQuestion.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblDlgQuestion As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo rbDlgQuestionYes.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rbDlgQuestionYes As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo rbDlgQuestionNo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rbDlgQuestionNo As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo lblPageTitle.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblPageTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo rtbMain.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rtbMain As Global.Telerik.Web.UI.RadToolBar

    '''<summary>
    '''Controllo i0.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents i0 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents i1 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i2.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents i2 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i3.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents i3 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i4.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents i4 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo rpbFiltro.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rpbFiltro As Global.Telerik.Web.UI.RadPanelBar

    '''<summary>
    '''Controllo lbltoolBarFilterCodArt.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lbltoolBarFilterCodArt As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtToolBarFilterCodArt.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents txtToolBarFilterCodArt As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo lblToolBarFilterCodCassa.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblToolBarFilterCodCassa As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtToolBarFilterCodCassa.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents txtToolBarFilterCodCassa As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo lblToolBarFilterDescrArt.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblToolBarFilterDescrArt As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtToolBarFilterDescrArt.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents txtToolBarFilterDescrArt As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo chkToolBarFilterSoloArtOrdinati.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents chkToolBarFilterSoloArtOrdinati As Global.Telerik.Web.UI.RadCheckBox

    '''<summary>
    '''Controllo ribFilterClear.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents ribFilterClear As Global.Telerik.Web.UI.RadImageButton

    '''<summary>
    '''Controllo lblToolBarFilterReparto.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblToolBarFilterReparto As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlToolBarFilterReparto.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents ddlToolBarFilterReparto As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblToolBarFilterCategoria.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblToolBarFilterCategoria As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlToolBarFilterCategoria.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents ddlToolBarFilterCategoria As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblToolBarFilterClasse.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblToolBarFilterClasse As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlToolBarFilterClasse.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents ddlToolBarFilterClasse As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblToolBarFilterSottoClasse.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblToolBarFilterSottoClasse As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlToolBarFilterSottoClasse.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents ddlToolBarFilterSottoClasse As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo rgOrdine.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rgOrdine As Global.Telerik.Web.UI.RadGrid

    '''<summary>
    '''Controllo QuantitaNumericEditor.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents QuantitaNumericEditor As Global.Telerik.Web.UI.GridNumericColumnEditor

    '''<summary>
    '''Controllo QtaMisuraNumericEditor.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents QtaMisuraNumericEditor As Global.Telerik.Web.UI.GridNumericColumnEditor

    '''<summary>
    '''Controllo TextEditor1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents TextEditor1 As Global.Telerik.Web.UI.GridTextBoxColumnEditor

    '''<summary>
    '''Controllo RadLabel1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents RadLabel1 As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo rdpDataConsegna.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rdpDataConsegna As Global.Telerik.Web.UI.RadDatePicker

    '''<summary>
    '''Controllo lblImponibile.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblImponibile As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblValImponibile.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblValImponibile As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblImposta.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblImposta As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblValImposta.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblValImposta As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblTotale.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblTotale As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblValTotale.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblValTotale As Global.Telerik.Web.UI.RadLabel
End Class
