' Sets the browser title and the brand label to the company name from the application's
' configuration, and shows the application name with the running assembly's version.
Imports Sydadex.Settings

Public Class Site
    Inherits System.Web.UI.MasterPage

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim strBrand As String = New PageMethods().GetConfigurazioni(Application).GetValString(Configurazioni.TipoConf.DatiAzienda, Configurazioni.DatiAzienda.RagioneSociale)

        Page.Title = strBrand
        lblBrand.Text = strBrand
        lblAppName.Text = String.Format("<span>Sydadex B2B</span> <span style=""font-size: 10px;"">({0})</span>",
                                        Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString())

    End Sub

End Class
