' Renders one form row: a label holding Text, then the markup of each child control in order. When
' Description is non-empty, the label also gets a help link with a localized prompt and a popup
' span showing Description. ParseChildren(False) makes content nested in the tag into child
' controls. Render writes those children itself and does not call the base Render, so no outer tag
' of the base control is written.
Imports System.Web.UI
Imports Sysazo.Incentive.Web.Site.Helper

Namespace UI.Controls
  <ParseChildren(False)> Public Class FormBodyItem
    Inherits WebControlBase

    Public Property Text() As String
      Get
        Return ViewStateHelper.GetString(ViewState, "Text")
      End Get
      Set(ByVal value As String)
        ViewState("Text") = value
      End Set
    End Property

    Public Property Description() As String
      Get
        Return ViewStateHelper.GetString(ViewState, "Description")
      End Get
      Set(ByVal value As String)
        ViewState("Description") = value
      End Set
    End Property

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
      With writer
        If Not String.IsNullOrEmpty(Description) Then
          .Write("<label>{0} <a class=""help"">{1}<span class=""popup""><span>{2}</span></span></a></label>", Text, Resources.incentive.WhatIsThis, Description)
        Else
          .Write("<label>{0}</label>", Text)
        End If


        Dim objControl As Control
        For Each objControl In Me.Controls
          objControl.RenderControl(writer)
        Next


      End With

    End Sub
  End Class
End Namespace
