Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Web.UI.Managers

Namespace UI.Pages

''' <summary>
''' Lists widgets ten at a time for a page shown inside a parent window. Clicking an entry asks the
''' parent editor to insert an addwidget link and then closes the parent's context menu.
''' </summary>
Public Class LinkToWidget
    Inherits PageBase

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents lnkCss As System.Web.UI.HtmlControls.HtmlLink
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ctlSM As System.Web.UI.ScriptManager
    Protected WithEvents ctlUpd1 As System.Web.UI.UpdatePanel

    Protected WithEvents repWidgets As Sysazo.Incentive.Web.Site.UI.Controls.Repeater
    Protected WithEvents liNoResult As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lnkPrevious As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNext As System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' Page size passed to PagedWidgets. Index 0 is the first page, since OnInit loads
    ''' LoadWidgets(0).
    ''' </summary>
    Private Const m_intPageSize As Integer = 10

    ''' <summary>
    ''' Created in OnInit on every request, because LoadWidgets and repWidgets_ItemDataBound both
    ''' read it.
    ''' </summary>
    Dim m_objWM As Sysazo.Incentive.Web.UI.Managers.WidgetUIManager

    Protected Overrides Sub OnInit(ByVal e As EventArgs)

        MyBase.OnInit(e)
        ' Must be set before LoadWidgets below runs and before any postback handler rebinds the
        ' repeater.
        m_objWM = New WidgetUIManager("widgets")

        lnkCss.Href = String.Format("{0}incentive.css", Sysazo.Incentive.Web.UI.Managers.ThemeManager.CurrentThemeUrl)

        ' Only the first request binds page 0 here. Later pages are bound by Navigate_OnClick.
        If Not Page.IsPostBack Then
            LoadWidgets(0)
        End If


    End Sub

    Private Sub repWidgets_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repWidgets.ItemDataBound

        ' Header, footer and separator rows carry no DataItem, so only data rows are filled in.
        If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then

            Dim objWidget As Sysazo.Incentive.Web.UI.Managers.Widget = DirectCast(e.Item.DataItem, Sysazo.Incentive.Web.UI.Managers.Widget)


            Dim objAnchor As HtmlControls.HtmlAnchor = DirectCast(e.Item.FindControl("anchorItem"), HtmlControls.HtmlAnchor)
            ' The name is looked up by the widget's ID and cut to 40 characters for display.
            objAnchor.InnerHtml = m_objWM.GetName(objWidget.ID).Ellipsis(40)
            ' Single quotes in the name are backslash-escaped so it stays inside the JavaScript
            ' string literal. For example, It's becomes It\'s.
            objAnchor.Attributes.Item("onclick") = String.Format("window.parent.TextEditor_InsertLinkExt('addwidget:{0}', '{1}');window.parent.KillContextMenu();", objWidget.ID, m_objWM.GetName(objWidget.ID).Replace("'", "\'"))
            objAnchor = Nothing

        End If

    End Sub

    Private Sub LoadWidgets(ByVal intIndex As Integer)

        Dim pgWidgets As PagedList(Of Sysazo.Incentive.Web.UI.Managers.Widget) = m_objWM.PagedWidgets(m_intPageSize, intIndex)

        ' The no-result element shows only when the fetched page is empty.
        liNoResult.Visible = pgWidgets.Count.Equals(0)

        With lnkNext
            ' Each button stores the neighbouring index: from index 3, next carries "4" and
            ' previous "2". Each is enabled only when the list reports that page exists.
            .CommandArgument = (intIndex + 1).ToString()
            .Enabled = pgWidgets.HasNextPage
        End With

        With lnkPrevious
            .CommandArgument = (intIndex - 1).ToString()
            .Enabled = pgWidgets.HasPreviousPage
        End With

        repWidgets.DataSource = pgWidgets
        repWidgets.DataBind()

    End Sub

    Protected Sub Navigate_OnClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim intIndex As Integer
        ' The sender's CommandArgument, set in LoadWidgets, holds the target index. A value that
        ' fails to parse leaves intIndex at 0, so the first page loads.
        Int32.TryParse(DirectCast(sender, LinkButton).CommandArgument, intIndex)

        LoadWidgets(intIndex)

    End Sub

End Class

End Namespace
