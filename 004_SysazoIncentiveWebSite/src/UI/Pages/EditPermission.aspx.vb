' Lets a user with write access edit the access control list of the current content item.
' OnPreInit sets up the master page and checks access, OnLoad fills the permission editor from the
' stored list on the first request, and the save handler writes the edited list back and sends the
' browser to the item's URL.
Imports Sysazo.Incentive
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Logic

Namespace UI.Pages
Public Class EditPermissionPage
    Inherits PageBase

#Region "Pre init"

    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
        MyBase.OnPreInit(e)

        Dim m As MasterPageBase = Master
        ' Setup master
        If (CurrentContent.Type = Model.ContentType.Article) Then
            m.SelectedMenu = "wiki"
        Else
            m.SelectedMenu = "blog"
        End If

        m.BodyCssClass = "settings permission"
        m.HelpID = "editpermissions"

        ' Requires write access on the current item, checked in PreInit before Init, Load or the
        ' save handler run.
        CheckPageAccess(AccessMask.Write)

    End Sub

#End Region

#Region "Init"

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)

        ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.Permissions, Nothing)
        ctlForm.Title = String.Format(Resources.incentive.EditPermissions, CurrentContent.Title)

    End Sub

#End Region

#Region "Load"

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        If (Not Page.IsPostBack) Then
            lnkCancel.HRef = CurrentContent.Url

            ' With no child items there is nothing to pass the list on to, so the choice of
            ' applying to sub-pages is hidden.
            If (ContentManager.GetChildren(CurrentContent.ID).Count = 0) Then
                ctlApplyOn.Visible = False
            End If

            ctlPermissionEditor.SetAccessList(ContentManager.GetAccessControlList(CurrentContent.ID))

        End If
    End Sub

#End Region

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim lstAcl As List(Of AccessControlEntry) = ctlPermissionEditor.GetAccessList()

        ' The third argument passes the radio button's state, telling the manager whether the list
        ' also goes to sub-pages.
        ContentManager.SetAccessControlList(CurrentContent.ID, lstAcl, radThisPageAndSubPages.Checked, AccessMask.Write)

        If (Not radThisPageAndSubPages.Checked) Then
            ' Set children to apply on mode "None"
            ContentHelper.SetChildAcl(CurrentContent.ID, Model.ContentType.Article Or Model.ContentType.File, lstAcl, AccessMask.Write)
        End If

        ' Navigation is done by a client script block sent with the response, so the browser
        ' leaves only once the postback has finished.
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me.Page, Me.GetType(), "redirect", "window.location.href = '" & CurrentContent.Url & "';", True)

    End Sub

End Class
End Namespace
