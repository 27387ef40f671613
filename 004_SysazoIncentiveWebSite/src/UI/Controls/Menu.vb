' Renders a list of MenuItem objects as nested unordered lists, either as a horizontal bar or as a
' vertical list that can show images. OnLoad walks the top-level items and their direct children.
' For each one with a Hotkey, it adds a call to a client-side shortcut.add function, which binds
' Ctrl+Shift plus that key to a page navigation or to the item's ClientClick script. It puts the
' script block into the page header. Render reads the same Items list later, so Items must be
' filled before OnLoad for hotkeys to be bound. Only two levels of Items are ever visited.
Imports System.Text
Imports System.Web.UI

Namespace UI.Controls
  Public Class Menu
    Inherits WebControlBase

    ''' <summary>
    ''' Layout selector read by Render; only the exact string "horizontal" picks the bar layout, and
    ''' any other value, Nothing included, gives the vertical list.
    ''' </summary>
    Private m_strType As String
    Private m_strCssClass As String
    Private m_lstItems As New List(Of UI.MenuItem)
    Private m_blnClickToOpen As Boolean = False
    ''' <summary>
    ''' Prefix shared by the bound client shortcuts and the key hints shown beside child items, e.g.
    ''' Hotkey "S" is bound and shown as "Ctrl+Shift+S".
    ''' </summary>
    Private Const m_ShortcutCombination As String = "Ctrl+Shift"

    Public Overridable Property Type() As String
      Get
        Return m_strType
      End Get
      Set(ByVal Value As String)
        m_strType = Value
      End Set
    End Property

    ''' <summary>
    ''' Falls back to "menu" when unset or empty, so the outer ul always gets a class attribute with
    ''' a value.
    ''' </summary>
    Public Overrides Property CssClass() As String
      Get
        If String.IsNullOrEmpty(m_strCssClass) Then Return "menu"
        Return m_strCssClass
      End Get
      Set(ByVal value As String)
        m_strCssClass = value
      End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list, but the setter accepts Nothing, which is why OnLoad and Render both
    ''' test for Nothing before looping.
    ''' </summary>
    Public Overridable Property Items() As List(Of UI.MenuItem)
      Get
        Return m_lstItems
      End Get
      Set(ByVal Value As List(Of UI.MenuItem))
        m_lstItems = Value
      End Set
    End Property

    ''' <summary>
    ''' Returns a desc span wrapping the item's Description, or an empty string when there is none;
    ''' only the horizontal layout uses it.
    ''' </summary>
    Private Function GetDescription(ByVal Item As UI.MenuItem) As String
      If Not String.IsNullOrEmpty(Item.Description) Then
        Return String.Format("<span class=""desc"">{0}</span>", Item.Description)
      End If
      Return ""
    End Function

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
      Dim sb As New StringBuilder

      MyBase.OnLoad(e)

      If Not Items Is Nothing Then

        For Each objItem As UI.MenuItem In Items
          If Not String.IsNullOrEmpty(objItem.Hotkey) Then
            If String.IsNullOrEmpty(objItem.ClientClick) Then
              ' Single quotes in Url are escaped so the URL can sit inside the single-quoted
              ' JavaScript string, e.g. a'b becomes 'a\'b'. The doubled braces are literal braces
              ' in AppendFormat. ClientClick, when present, is inserted as it stands and replaces
              ' navigation.
              sb.AppendFormat("shortcut.add(""{0}+{1}"",function() {{document.location.href='{2}';}});{3}", m_ShortcutCombination, objItem.Hotkey, objItem.Url.Replace("'", "\'"), vbCrLf)
            Else
              sb.AppendFormat("shortcut.add(""{0}+{1}"",function() {{{2};}});{3}", m_ShortcutCombination, objItem.Hotkey, objItem.ClientClick, vbCrLf)
            End If
          End If
          ' The same two cases are applied to direct children only; grandchildren are never
          ' scanned.
          If Not objItem.Items Is Nothing Then
            For Each objChild As UI.MenuItem In objItem.Items
              If Not String.IsNullOrEmpty(objChild.Hotkey) Then
                If String.IsNullOrEmpty(objChild.ClientClick) Then
                  sb.AppendFormat("shortcut.add(""{0}+{1}"",function() {{document.location.href='{2}';}});{3}", m_ShortcutCombination, objChild.Hotkey, objChild.Url.Replace("'", "\'"), vbCrLf)
                Else
                  sb.AppendFormat("shortcut.add(""{0}+{1}"",function() {{{2};}});{3}", m_ShortcutCombination, objChild.Hotkey, objChild.ClientClick, vbCrLf)
                End If
              End If
            Next
          End If
        Next

        ' The script block is added only when at least one hotkey was found. It goes into
        ' Page.Header, which exists only when the page has a server-side head element.
        If sb.Length > 0 Then
          Page.Header.Controls.Add(New LiteralControl(String.Format("{0}<script type=""text/javascript"">{1}</script>{0}", vbCrLf, sb.ToString)))
        End If

      End If
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
      ' The outer ul is opened lazily on the first item, so an empty Items list writes nothing;
      ' blnFirst also decides whether the closing tags are written at the end.
      Dim blnFirst As Boolean = True
      Dim intChildCount As Integer, intChildsSeen As Integer
      Dim intSubMenuCount As Integer = 0
      Dim strLink As String, strShortcut As String, strID As String

      If Not Items Is Nothing Then

        If Type = "horizontal" Then

          For Each objItem As UI.MenuItem In Items

            strLink = ""
            strID = ""
            ' In the horizontal bar, the first item only supplies a title li with its Text. Its
            ' Url and children are not rendered, although OnLoad still binds its hotkey.
            If blnFirst Then
              writer.WriteLine(String.Format("<ul class=""{0}"">", CssClass))
              writer.WriteLine(String.Format("<li class=""name""><span class=""title"">{0}</span></li>", objItem.Text))
              blnFirst = False
            Else
              ' A later item with at least one child becomes a parent li holding a nested ul; its
              ' href falls back to "#" when Url is empty.
              If Not objItem.Items Is Nothing AndAlso objItem.Items.Count > 0 Then
                If m_blnClickToOpen Then
                  intSubMenuCount += 1
                  strLink = String.Format(" onclick=""javascript:showlayer('sm{0}')"" ", intSubMenuCount)
                  strID = String.Format(" id=""sm{0}""", intSubMenuCount)
                End If
                writer.WriteLine(String.Format("<li class=""parent""{3}><a href=""{0}""{1}>{2}</a>", IIf(String.IsNullOrEmpty(objItem.Url), "#", objItem.Url), strLink, objItem.Text, strID))
                writer.WriteLine("<ul>")
                ' The count and the running counter mark the last child: three children get the
                ' classes first, none and last, while a single child gets "first last".
                intChildCount = objItem.Items.Count
                intChildsSeen = 0
                Dim blnFirstChild As Boolean = True
                For Each objChild As UI.MenuItem In objItem.Items

                  strLink = ""
                  strShortcut = ""
                  intChildsSeen += 1
                  ' A child's hotkey is shown as a key span after its text, e.g. Hotkey "P" gives
                  ' "Ctrl+Shift+P".
                  If Not String.IsNullOrEmpty(objChild.Hotkey) Then strShortcut = String.Format("<span class=""key"">{0}+{1}</span>", m_ShortcutCombination, objChild.Hotkey)
                  If Not String.IsNullOrEmpty(objChild.ClientClick) Then strLink = String.Format(" onclick=""{0}""", objChild.ClientClick)
                  If blnFirstChild AndAlso intChildsSeen = intChildCount Then
                    writer.WriteLine(String.Format("<li class=""first last""><a href=""{0}""{1}>{2} {3}", objChild.Url, strLink, objChild.Text, strShortcut))
                    writer.Write(GetDescription(objChild))
                    writer.WriteLine("</a></li>")
                    blnFirstChild = False
                  ElseIf blnFirstChild Then
                    writer.WriteLine(String.Format("<li class=""first""><a href=""{0}""{1}>{2} {3}", objChild.Url, strLink, objChild.Text, strShortcut))
                    writer.Write(GetDescription(objChild))
                    writer.WriteLine("</a></li>")
                    blnFirstChild = False
                  ElseIf intChildsSeen = intChildCount Then
                    writer.WriteLine(String.Format("<li class=""last""><a href=""{0}""{1}>{2} {3}", objChild.Url, strLink, objChild.Text, strShortcut))
                    writer.Write(GetDescription(objChild))
                    writer.WriteLine("</a></li>")
                  Else
                    writer.WriteLine(String.Format("<li><a href=""{0}""{1}>{2} {3}", objChild.Url, strLink, objChild.Text, strShortcut))
                    writer.Write(GetDescription(objChild))
                    writer.WriteLine("</a></li>")
                  End If

                Next
                writer.WriteLine("</ul>")
                writer.WriteLine("</li>")
              ElseIf Not String.IsNullOrEmpty(objItem.ClientClick) Then
                ' A leaf item gets an onclick only when ClientClick is set; its Url is written as
                ' it stands, even when empty.
                writer.WriteLine(String.Format("<li><a href=""{0}"" onclick=""{1}"">{2}</a></li>", objItem.Url, objItem.ClientClick, objItem.Text))
              Else
                writer.WriteLine(String.Format("<li><a href=""{0}"">{1}</a></li>", objItem.Url, objItem.Text))
              End If
            End If

          Next

          ' A clear li is added before closing the bar, but only if the first item opened the ul.
          If Not blnFirst Then
            writer.WriteLine("<li class=""clear""></li>")
            writer.WriteLine("</ul>")
          End If

        Else
          ' vertical menu
          For Each objItem As UI.MenuItem In Items
            ' In the vertical layout, every item, the first included, becomes a link li whose
            ' class comes from the item's own CssClass when it has one.
            strLink = ""
            If Not String.IsNullOrEmpty(objItem.ClientClick) Then strLink = String.Format(" onclick=""{0}""", objItem.ClientClick)
            If blnFirst Then
              writer.WriteLine(String.Format("<ul class=""{0}"">", CssClass))
              blnFirst = False
            End If
            If Not String.IsNullOrEmpty(objItem.CssClass) Then
              writer.WriteLine(String.Format("<li class=""{0}"">", objItem.CssClass))
            Else
              writer.WriteLine("<li>")
            End If
            ' Description serves as the link title. When ImgUrl is set, an image with Description
            ' as alt replaces Text.
            writer.Write(String.Format("<a href=""{0}"" title=""{1}""{2}>", objItem.Url, objItem.Description, strLink))
            If Not String.IsNullOrEmpty(objItem.ImgUrl) Then
              writer.Write(String.Format("<img src=""{0}"" alt=""{1}"" />", objItem.ImgUrl, objItem.Description))
            Else
              writer.Write(objItem.Text)
            End If
            writer.Write("</a>")
            ' The nested ul is opened together with the first child's li. The closing lines after
            ' the loop then end both the nested ul and the parent li, while a childless item
            ' closes its li at once.
            If Not objItem.Items Is Nothing AndAlso objItem.Items.Count > 0 Then
              intChildCount = objItem.Items.Count
              intChildsSeen = 0
              Dim blnFirstChild As Boolean = True
              For Each objChild As UI.MenuItem In objItem.Items

                intChildsSeen += 1
                strLink = ""
                If Not String.IsNullOrEmpty(objChild.ClientClick) Then strLink = String.Format(" onclick=""{0}""", objChild.ClientClick)
                ' First and last children get position classes on their li, and only middle
                ' children get their own CssClass there; every child's anchor gets its CssClass
                ' when set.
                If blnFirstChild Then
                  If intChildsSeen = intChildCount Then
                    writer.WriteLine("<ul><li class=""first last"">")
                  Else
                    writer.WriteLine("<ul><li class=""first"">")
                  End If
                  blnFirstChild = False
                ElseIf intChildsSeen = intChildCount Then
                  writer.WriteLine("<li class=""last"">")
                Else
                  If Not String.IsNullOrEmpty(objChild.CssClass) Then
                    writer.WriteLine(String.Format("<li class=""{0}"">", objChild.CssClass))
                  Else
                    writer.WriteLine("<li>")
                  End If
                End If

                If Not String.IsNullOrEmpty(objChild.CssClass) Then
                  writer.Write("<a href=""{0}"" class=""{1}"" title=""{2}""{3}>", objChild.Url, objChild.CssClass, objChild.Description, strLink)
                Else
                  writer.Write("<a href=""{0}"" title=""{1}""{2}>", objChild.Url, objChild.Description, strLink)
                End If

                ' An image child has an empty alt, and its hotkey and description spans are shown
                ' only when Text is rendered instead of an image.
                If Not String.IsNullOrEmpty(objChild.ImgUrl) Then
                  writer.Write(String.Format("<img src=""{0}"" alt="""" />", objChild.ImgUrl))
                Else
                  writer.Write(objChild.Text)
                  If Not String.IsNullOrEmpty(objChild.Hotkey) Then writer.Write(" <span class=""key"">{0}+{1}</span>", m_ShortcutCombination, objChild.Hotkey)
                  If Not String.IsNullOrEmpty(objChild.Description) Then writer.Write(" <span class=""desc"">{0}</span>", objChild.Description)
                End If
                writer.Write("</a>")
                writer.WriteLine("</li>")

              Next

              writer.WriteLine("</ul>")
              writer.WriteLine("</li>")
            Else
              writer.WriteLine("</li>")
            End If
          Next
          ' The outer ul is closed only if the first item opened it.
          If Not blnFirst Then
            writer.WriteLine("</ul>")
          End If
        End If

      End If
    End Sub

    ''' <summary>
    ''' Overridden to write nothing.
    ''' </summary>
    Protected Overrides Sub RenderContents(ByVal writer As System.Web.UI.HtmlTextWriter)
    End Sub

  End Class
End Namespace
