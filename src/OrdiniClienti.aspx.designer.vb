Option Strict On
Option Explicit On


Partial Public Class OrdiniClienti

    '''<summary>
    '''RadCodeBlock1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RadCodeBlock1 As Global.Telerik.Web.UI.RadCodeBlock

    '''<summary>
    '''rwDlgWarn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rwDlgWarn As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''imgDlgWarn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents imgDlgWarn As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblDlgWarn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblDlgWarn As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''rbDlgWarnConferma control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbDlgWarnConferma As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''rwDestinazioni control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rwDestinazioni As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''rgDestinazioni control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rgDestinazioni As Global.Telerik.Web.UI.RadGrid

    '''<summary>
    '''rbSelCliFattDestOK control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbSelCliFattDestOK As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''rbSelCliFattDestClose control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbSelCliFattDestClose As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''lblPageTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPageTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tbMain control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbMain As Global.Telerik.Web.UI.RadToolBar

    '''<summary>
    '''i0 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents i0 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''i1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents i1 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''i2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents i2 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''i3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents i3 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''rgOrdini control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rgOrdini As Global.Telerik.Web.UI.RadGrid
End Class
