Imports Sysazo.Incentive.Logic

Namespace UI.Setup
Public Partial Class _license
    Inherits System.Web.UI.Page
    Dim objLicense As Model.License

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        ' Tells the setup master page that this is the "license" step.
        Dim objMaster As setup = DirectCast(Me.Master, setup)
        objMaster.StepName() = "license"
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Read on every load, including postbacks, so next_Click compares the entered key against
        ' the stored one.
        objLicense = LicenseManager.Info

        If Not Page.IsPostBack Then
            If objLicense.Valid = True Then
                txtLicense.Text = objLicense.Key
            End If
        End If
    End Sub

    Private Sub next_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim strKey As String = txtLicense.Text.Trim()

        If String.IsNullOrEmpty(strKey) Then
            message.Attributes("class") = "error"
            message.InnerText = Resources.incentive.LicenseRequired

            Exit Sub
        End If

        Dim strMessage As String = ""

        ' Update runs only for a new key or an invalid stored license. Otherwise strMessage stays
        ' empty and the user moves on. A non-empty message means the key was rejected, so it is
        ' shown and the page stays.
        If objLicense.Key <> strKey OrElse objLicense.Valid = False Then
            LicenseManager.Update(strKey, strMessage)
        End If

        If String.IsNullOrEmpty(strMessage) Then
            Response.Redirect("~/setup/authentication.aspx")
        Else
            message.Attributes("class") = "error"
            message.InnerText = strMessage
        End If
    End Sub
End Class
End Namespace
