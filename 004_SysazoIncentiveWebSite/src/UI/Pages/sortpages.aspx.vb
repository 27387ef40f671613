' Lets a user with write access reorder the child articles of the current page. The first load
' lists them, and a save posts their new order as comma-separated ids. Those ids are checked for
' write access and passed to SetSortOrder.
Imports Sysazo.Incentive
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.Resources
Imports System
Imports System.Collections
Imports System.Web.UI

Imports Sysazo.Incentive.Web.Site.UI.MasterPages
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Logic
Imports System.Collections.Generic
Imports System.Text

Namespace UI.Pages
	Public Class SortPages
		Inherits PageBase

		Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
			MyBase.OnPreInit(e)

            Me.CheckPageAccess(AccessMask.Write)

            With DirectCast(Me.Master, MasterPages.site)
                .SelectedMenu = "wiki"
                .BodyCssClass = "settings sort"
                .HelpID = "sort"
            End With
		End Sub

		Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
			MyBase.OnLoad(e)

			' The list is filled only on the first request; on postback the order comes from the
			' hdnSort form field.
			If Not Page.IsPostBack Then
				lnkCancel.HRef = Me.CurrentContent.Url

				' The save shortcut calls the client function Form_OnSubmit before posting back
				' through btnSave.
				btnSave.ShortcutScript = String.Format("Form_OnSubmit();javascript: {0}", Page.ClientScript.GetPostBackEventReference(btnSave, Nothing))

				Dim subPages As IList(Of Model.Content) = ContentManager.GetChildren(Me.CurrentContent.ID, Model.ContentType.Article)

				For Each p In subPages
					lstSort.Items.Add(New ListItem(p.Title, p.ID.ToString()))
				Next

				If lstSort.Items.Count > 0 Then
					lstSort.SelectedIndex = 0
				End If

				lstSort.Focus()
			End If
		End Sub

		Private Sub btnSave_Click(sender As Object, e As System.EventArgs) Handles btnSave.Click
			Dim currentSort As Integer = 1
			Dim subPages As New List(Of Model.Content)

			Dim c As Model.Content
			Dim s As New StringBuilder

			' List position sets the order: "12,,5" yields 12 then 5, with empty entries skipped;
			' ids with no content are dropped.
			For Each strID In Split(Request.Form("hdnSort"), ",")
				If String.IsNullOrEmpty(strID) Then Continue For
				c = ContentManager.Get(Integer.Parse(strID))

				If c IsNot Nothing Then
                    If Not ContentManager.HasAccess(c.ID, AccessMask.Write) Then
                        s.AppendFormat("{0}\n", c.Title)
                    End If

					subPages.Add(c)
				End If
			Next

            ' If any page lacks write access, all such titles are listed in one alert and no order
            ' is saved.
            If s.Length > 0 Then
                Me.DisplayMessage(String.Format(Resources.incentive.SortModifyAccessAlert, s.ToString()))
                Exit Sub
            End If

            ContentManager.SetSortOrder(subPages)

            Response.Redirect(Me.CurrentContent.Url)
        End Sub

    End Class
End Namespace
