' Searches directory accounts by a name filter, lets the user tick some of them, and imports new
' ones or syncs those already present. btnSearch_Click1 fills the repeater through SearchUsers and
' registers a select-all script. btnImport_Click reads the ticked chkUserName values straight from
' the posted form, so the import works on whatever names the browser sent rather than on repeater
' state.
Imports Sysazo.Incentive.Exceptions
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.Resources
Imports System.Text
Imports Sysazo.Incentive.Web.UI.Managers


Namespace UI.Pages
Partial Public Class ImportFromAD
    Inherits PageBase

#Region "Page_"

    Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
        MyBase.OnPreInit(e)

        With CType(Master, MasterPageBase)
            .SelectedMenu = "settings"
            .BodyCssClass = "settings importusers"
            .HelpID = "importfromad"
        End With

        CheckPolicy("importusers")
    End Sub

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)

        ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.ImportUsers, Nothing)

        btnCancel.HRef = String.Format("{0}settings", PathHelper.RootUrl)

        'To prevent "The request failed with HTTP status 502: Bad Gateway." on long operation with many users
        Server.ScriptTimeout = 900


    End Sub

#End Region

#Region "Btn_"

    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim counterAdded As Integer
        Dim counterExists As Integer
        Dim counterSynced As Integer

        Dim adUser As User

        ' Several checkboxes sharing the name chkUserName post back as one comma-joined string,
        ' which is why it is split on commas.
        Dim usernames = Request.Form("chkUserName")
        If usernames IsNot Nothing AndAlso usernames.Length > 0 Then
            For Each username As String In usernames.Split(",")
                ' A name already known locally is synced or counted as existing. Otherwise it is
                ' looked up in the directory, and if that returns Nothing it is counted nowhere.
                adUser = UserManager.GetByUsername(username)
            If adUser Is Nothing Then

                    adUser = UserManager.GetFromAD(username)

                    If adUser IsNot Nothing Then
                       ' The counter is raised before Import. For example, posting "a,b,c" where
                       ' only a is new gives 1 added, with b and c counted as 2 synced if chkSync
                       ' is ticked or 2 existing if not.
                       counterAdded += 1
                    Try
                        UserManager.Import(adUser)
                    Catch ex As LicenseException
                        ' A LicenseException stops the loop and skips the summary, but users
                        ' imported earlier in the loop stay imported. No other exception type is
                        ' caught here.
                        DisplayMessage(String.Format(Resources.incentive.AddUserLicenseException, ex.Usercount.ToString), True)
                        Exit Sub
                    End Try
                    End If
                Else
                Dim synced As Boolean = False

                    If chkSync.Checked Then
                    UserManager.SyncUser(adUser)
                        counterSynced += 1
                        synced = True
                    End If

                If Not synced Then
                    counterExists += 1
                End If
            End If
            Next
        End If

        ' The format arguments are supplied in the order added, existing, synced.
        DisplayMessage(String.Format(Resources.incentive.NumberOfUsersImported, counterAdded, counterExists, counterSynced), True)
    End Sub

    Private Sub btnSearch_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        SearchUsers(txtFilter.Text)

        Dim strScript = New StringBuilder()

        ' ChrW(36) is "$", jQuery's alias. The handler is delegated from document, so the
        ' #selector checkbox still works on rows rendered by later searches.
        strScript.AppendLine(ChrW(36) & "(document).on('click', '#selector', function() {")
        strScript.AppendLine("    var checked_status = this.checked;")
        strScript.AppendLine("    " & ChrW(36) & "('input[name=chkUserName]').each(function() {")
        strScript.AppendLine("        this.checked = checked_status;")
        strScript.AppendLine("    });")
        strScript.AppendLine("});")

        ' Registering through ScriptManager lets the script be emitted during asynchronous
        ' postbacks as well as full ones.
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, "selector_script", strScript.ToString(), True)
    End Sub

#End Region

#Region "Method_"
    Private Sub SearchUsers(ByVal strFilter As String)
        If String.IsNullOrEmpty(strFilter) Then
            DisplayMessage(Resources.incentive.EnterPartOfName, True)
            Return
        End If

        ' Empty input has already been rejected above, so "*" is the only way to pass an empty
        ' filter to SearchADUsers.
        If strFilter = "*" Then strFilter = ""

        Dim users As IList(Of User) = UserManager.SearchADUsers(strFilter)

        If users.Count > 0 Then
            With repUsers
                .DataSource = users
                .DataBind()
            End With
            ' Import is enabled only when the search returned rows, which keeps the button
            ' disabled after an empty search.
            btnImport.Enabled = True
            divResult.Visible = True

            divResultInfo.Visible = False
        Else
            btnImport.Enabled = False
            divResult.Visible = False

            divResultInfo.Visible = True
            divResultInfo.InnerHtml = Resources.incentive.NoSearchResultFound
        End If
    End Sub

#End Region


End Class
End Namespace
