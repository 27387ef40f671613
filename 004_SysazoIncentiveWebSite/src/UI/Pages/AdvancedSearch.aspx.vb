Imports Sysazo.Incentive.Configuration
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.UI.MasterPages
Imports System.Text
Imports System.Web.UI.WebControls

Namespace UI.Pages

    Public Class AdvancedSearch
        Inherits PageBase

        ''' <summary>
        ''' Fixed at ten results per page; nothing in this class reads it.
        ''' </summary>
        Protected Const m_intPageSize As Integer = 10
        Private m_strQueryText As String

#Region " Controls "

        Protected WithEvents ctlForm As UI.Controls.FormBody
        Protected WithEvents pnlSearch2 As Panel
        Protected WithEvents txtAnd As UI.Controls.TextBox
        Protected WithEvents txtExact As UI.Controls.TextBox
        Protected WithEvents txtOr As UI.Controls.TextBox
        Protected WithEvents txtExclude As UI.Controls.TextBox
        Protected WithEvents drpDate As UI.Controls.DropDownList
        Protected WithEvents radType As RadioButtonList
        Protected WithEvents chkFilter As CheckBoxList
        Protected WithEvents btnSearchHidden As Button
        Protected WithEvents btnSearch As UI.Controls.Button
        Protected WithEvents btnCancel As UI.Controls.Anchor

#End Region

#Region "Page events"

        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
            MyBase.OnPreInit(e)
            With CType(Master, MasterPages.site)
                .BodyCssClass = "settings advancedsearch"
                .ShowSearch = False
                .HelpID = "advancedsearch"
            End With

        End Sub

        ''' <summary>
        ''' Initilizes page and its content
        ''' </summary>
        ''' <param name="e">
        ''' Argument for <see cref="OnInit"/> 
        ''' </param>
        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)
            ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.AdvancedSearch, Nothing)
            ' The filter state and the cancel link are set only on the first request; after that,
            ' changing the type list calls SetVisibleFilter through its event handler.
            If Not Page.IsPostBack Then
                SetVisibleFilter()
                btnCancel.HRef = String.Format("{0}search", PathHelper.RootUrl())
            End If

            ' Removes the second type option by position, so this depends on the markup order of
            ' radType. It must run before the next check, which removes whatever item is last at
            ' that point.
            If SettingsManager.Get("showwiki", "1") <> "1" Then
                radType.Items.RemoveAt(1)
            End If
            If String.IsNullOrEmpty(SettingsManager.Get("general.indexservercatalog")) Then
                radType.Items.RemoveAt(radType.Items.Count - 1)
            End If

            ' The blog option is found by its value rather than its position, so it is removed
            ' correctly whatever the earlier removals did.
            If SettingsManager.Get("showblog", "1") <> "1" Then
                Dim blogItem As ListItem = radType.Items.FindByValue("/blog")
                If blogItem IsNot Nothing Then
                    radType.Items.Remove(blogItem)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Every filter item is first re-enabled, so switching between types resets the previous
        ''' choice. Items are then disabled by index, which relies on the markup order of chkFilter.
        ''' For "/file" the whole list is disabled.
        ''' </summary>
        Private Sub SetVisibleFilter()
            chkFilter.Enabled = True
            For Each li As ListItem In chkFilter.Items
                li.Enabled = True
            Next
            Select Case radType.SelectedValue
                Case "/wiki"
                    chkFilter.Items(1).Enabled = False
                    chkFilter.Items(2).Enabled = False
                    chkFilter.Items(5).Enabled = False
                Case "/blog"
                    chkFilter.Items(0).Enabled = False
                    chkFilter.Items(5).Enabled = False
                Case "/file"
                    chkFilter.Enabled = False
            End Select
        End Sub

        ''' <summary>
        ''' Joins the first character of each filter value that is both enabled and selected, so
        ''' filters disabled by SetVisibleFilter are dropped. For example, selected values "alpha"
        ''' and "gamma" give "/ag". No selection gives an empty string, so the URL gets no filter
        ''' segment.
        ''' </summary>
        Private Function GetFilter() As String
            Dim str As String = ""
            For Each li As ListItem In chkFilter.Items
                If li.Enabled AndAlso li.Selected Then
                    str &= li.Value.Substring(0, 1)
                End If
            Next
            If str.Length > 0 Then
                Return String.Format("/{0}", str)
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Splits on single spaces only, so repeated spaces yield empty terms that append the
        ''' prefix alone. For example, "red blue" with prefix " OR " gives " OR red OR blue". Input
        ''' that is empty after trimming adds nothing.
        ''' </summary>
        Private Sub GetSearchPart(ByVal strText As String, ByRef objQuery As StringBuilder, ByVal strItemPrefix As String)
            If strText.Trim.Length > 0 Then
                Dim terms() As String = Split(strText.Trim, " ")
                For Each strTerm As String In terms
                    objQuery.AppendFormat("{0}{1}", strItemPrefix, strTerm)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Builds the query in a fixed order: the exact phrase in quotes, then the AND terms, then
        ''' the OR group in parentheses, then the NOT terms. Each part begins with a space, and that
        ''' space is trimmed when the URL is built.
        ''' </summary>
        Private Sub Search()
            Dim objQuery As New StringBuilder
            If txtExact.Text.Trim.Length > 0 Then
                ' Inner quotes are removed so the phrase cannot break its own enclosing quotes.
                objQuery.AppendFormat("""{0}""", txtExact.Text.Trim.Replace("""", ""))
            End If
            If txtAnd.Text.Length > 0 Then
                GetSearchPart(txtAnd.Text, objQuery, " ")
            End If
            If txtOr.Text.Length > 0 Then
                objQuery.Append(" (")
                Dim objOr As New StringBuilder
                GetSearchPart(txtOr.Text, objOr, " OR ")
                If objOr.Length > 0 Then
                    ' Drops the leading " OR " (four characters), so "red blue" becomes "(red OR
                    ' blue)".
                    objOr.Remove(0, 4)
                End If
                objQuery.Append(objOr.ToString())
                objQuery.Append(")")
            End If
            If txtExclude.Text.Length > 0 Then
                GetSearchPart(txtExclude.Text, objQuery, " NOT ")
            End If

            ' The URL is root + "search" + type (or "/all" if none) + filter + "/date" (if a date
            ' is chosen) + "?q=" + the encoded query. For example: type "/blog", filter "/ag", no
            ' date gives "…search/blog/ag?q=…".
            Response.Redirect(String.Format("{0}search{1}{2}{3}?q={4}", _
                   IncentiveConfiguration.Current.RootUrl, _
                   IIf(radType.SelectedValue <> "", radType.SelectedValue, "/all").ToString, _
                   GetFilter(), _
                   IIf(drpDate.SelectedValue <> "", "/" & drpDate.SelectedValue, "").ToString, _
                   Server.UrlEncode(objQuery.ToString.TrimStart(" "c))))
        End Sub

#End Region

#Region " Control events "

        Private Sub radType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radType.SelectedIndexChanged
            SetVisibleFilter()
        End Sub
#End Region

        Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
            Search()
        End Sub

        ''' <summary>
        ''' The hidden button submits the same search as the visible one.
        ''' </summary>
        Private Sub btnSearchHidden_Click(sender As Object, e As EventArgs) Handles btnSearchHidden.Click
            Search()
        End Sub
    End Class

End Namespace
