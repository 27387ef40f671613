' User control that renders a popup panel, hidden and placed off-screen at -1000px. Its header
' shows Name and, unless HideClose is set, a close span that calls Global_ClosePopup. Child
' controls declared inside the tag are rendered in order, skipping literal text and invisible
' controls. ToolbarButton and ToolbarLink children are wrapped in a hover-styled item div,
' followed by their Description. Other controls render bare. A click anywhere in the panel calls
' bubbleEvent.
Imports System.Web.UI

Namespace UI.Controls
  <ParseChildren(False)> Public Class ToolbarContainer
    Inherits UserControlBase

    Private m_blnHideClose As Boolean
    Private m_strName As String
    Private m_objWidth As System.Web.UI.WebControls.Unit

    Public Property Name() As String
      Get
        Return m_strName
      End Get
      Set(ByVal value As String)
        m_strName = value
      End Set
    End Property

    Public Property HideClose() As Boolean
      Get
        Return m_blnHideClose
      End Get
      Set(ByVal value As Boolean)
        m_blnHideClose = value
      End Set
    End Property

    Public Property Width() As System.Web.UI.WebControls.Unit
      Get
        Return m_objWidth
      End Get
      Set(ByVal value As System.Web.UI.WebControls.Unit)
        m_objWidth = value
      End Set
    End Property

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
      Dim strDescription As String
      Dim strStyle As String = ""
      ' Width goes into the style only when set, e.g. 200px gives "width:200px".
      If Not Width.IsEmpty Then strStyle = String.Format("width:{0}", Width.ToString)
      With writer
        .Write("<div id=""{0}"" style=""visibility:hidden;left:-1000px;top:-1000px;{1}"" class=""menubuttoncontainer"" onclick=""bubbleEvent(event);"">", Me.ClientID, strStyle)
        .Write("<div class=""main"">")
        .Write("<div class=""head"">{0}&nbsp;", Name)
        If Not HideClose Then .Write("<span class=""close"" onclick=""Global_ClosePopup();"">{0}</span>", Resources.incentive.CloseSmall)
        .Write("</div>")
        Dim objControl As Control
        For Each objControl In Me.Controls
          ' Skipping LiteralControl drops any plain text or whitespace written between the child
          ' tags.
          If Not TypeOf (objControl) Is LiteralControl AndAlso objControl.Visible Then
            If TypeOf (objControl) Is ToolbarButton Then
              strDescription = CType(objControl, ToolbarButton).Description
            ElseIf TypeOf (objControl) Is ToolbarLink Then
              strDescription = CType(objControl, ToolbarLink).Description
            Else
              strDescription = ""
            End If
            If TypeOf (objControl) Is ToolbarButton OrElse TypeOf (objControl) Is ToolbarLink Then .Write("<div class=""menubuttonitem"" onmouseover=""this.className = 'menubuttonitem menubuttonitemhover';"" onmouseout=""this.className = 'menubuttonitem';"">")
            objControl.RenderControl(writer)
            ' The description div follows a line break inside the same item div, so it shows under
            ' the link.
            If Not String.IsNullOrEmpty(strDescription) Then
              .Write("<br />")
              .Write("<div class=""description"">{0}</div>", strDescription)
            End If
            If TypeOf (objControl) Is ToolbarButton OrElse TypeOf (objControl) Is ToolbarLink Then .Write("</div>")
          End If
        Next
        .Write("</div>")
        .Write("</div>")
      End With
    End Sub

  End Class
End Namespace
