' Renders client-side context menus defined in an XML file, as hidden nested div blocks that
' contextmenu.js shows and hides. OnInit loads the XML and registers the script include once per
' page. Render records the current content ID and writes an empty main container. It then calls
' CreateMenu for every menu element, however deeply nested. CreateMenu turns each menu either into
' a list of actions and submenu links or into an iframe whose source carries the current content
' ID.
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.UI.Managers
Imports System.Web
Imports System.Web.UI
Imports System.Xml

Namespace UI.Controls
    <ParseChildren(False)> _
    Public Class ContextMenu
        Inherits WebControlBase

#Region "Constructor"
        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " Members "

        ''' <summary>
        ''' Holds the menu definition loaded in OnInit and read in Render.
        ''' </summary>
        Private m_objXmlMenu As XmlDocument
        ''' <summary>
        ''' Set in Render before any menu is written, and used by CreateMenu to build the
        ''' framesource URLs.
        ''' </summary>
        Private m_strCurrentContentID As String
        ''' <summary>
        ''' When false, items whose allowfiles attribute is "1" are left out of the menus.
        ''' </summary>
        Private m_blnAllowFiles As Boolean

#End Region

#Region " Properties "

        Public Property AllowFiles() As Boolean
            Get
                Return m_blnAllowFiles
            End Get
            Set(ByVal Value As Boolean)
                m_blnAllowFiles = Value
            End Set
        End Property

#End Region

#Region " Protected Overrides "

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)

            m_objXmlMenu = New XmlDocument()

            ' The file is read from disk on every request; a missing or malformed file makes Load
            ' throw during Init.
            m_objXmlMenu.Load(PathHelper.RootDir & "controls\contextmenu\contextmenu.xml")

            ' The include key is checked first, so several context menus on one page add the
            ' script only once.
            If Not Page.ClientScript.IsClientScriptIncludeRegistered("contextmenuscript") Then
                Page.ClientScript.RegisterClientScriptInclude("contextmenuscript", PathHelper.RootUrl & "controls/contextmenu/contextmenu.js")
            End If
        End Sub

        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            ' Without current content the ID is empty, so framesource URLs end in "id=".
            If CurrentContent IsNot Nothing Then
                m_strCurrentContentID = CurrentContent.ID.ToString
            Else
                m_strCurrentContentID = ""
            End If

            writer.Write("<div id=""divMainContextMenu"" class=""context"" style=""display:none;position:absolute;"" onclick=""Global_IsDirty=false;bubbleEvent(event);"" onselectstart=""return false;"" onmousedown=""return false;"" oncontextmenu=""return false;""></div>")

            ' The "//menu" query matches menus at every depth, so submenus are written as separate
            ' sibling blocks rather than inside their parent's markup.
            For Each objXmlParent As XmlElement In m_objXmlMenu.SelectNodes("//menu")
                CreateMenu(writer, objXmlParent)
            Next

        End Sub

        Private Sub CreateMenu(ByRef writer As System.Web.UI.HtmlTextWriter, ByVal objXmlParent As XmlElement)
            Dim strCurrentContentID As String
            Dim strParentID As String = ""
            Dim strMenuParentID As String = ""
            Dim strItemParameters As String = ""

            If CurrentContent IsNot Nothing Then
                strCurrentContentID = CurrentContent.ID.ToString
            Else
                strCurrentContentID = ""
            End If

            ' A submenu is a menu inside an item inside another menu; only that shape gets a
            ' parentid attribute and a back link pointing at the outer menu's id.
            If objXmlParent.ParentNode IsNot Nothing AndAlso objXmlParent.ParentNode.Name = "item" Then
                If objXmlParent.ParentNode.ParentNode IsNot Nothing AndAlso objXmlParent.ParentNode.ParentNode.Name = "menu" Then
                    strMenuParentID = DirectCast(objXmlParent.ParentNode.ParentNode, XmlElement).GetAttribute("id")
                    strParentID = String.Format(" parentid=""contextmenu_{0}""", strMenuParentID)
                End If
            End If


            If Not String.IsNullOrEmpty(objXmlParent.GetAttribute("src")) Then
                If String.IsNullOrEmpty(objXmlParent.GetAttribute("parameters")) Then
                    ' Example: src "edit.aspx", no parameters and content ID 42 give
                    ' framesource="edit.aspx?id=42"; adding parameters "mode=1" gives
                    ' "edit.aspx?id=42&mode=1".
                    strItemParameters = String.Format(" framesource=""{0}?id={1}""", objXmlParent.GetAttribute("src"), m_strCurrentContentID)
                Else
                    strItemParameters = String.Format(" framesource=""{0}?id={1}&{2}""", objXmlParent.GetAttribute("src"), m_strCurrentContentID, objXmlParent.GetAttribute("parameters"))
                End If

            End If

            ' Each menu block's id is "contextmenu_" plus the menu's id attribute, and the script
            ' looks menus up by that id.
            writer.Write("<div id=""contextmenu_{0}"" style=""display:none;""{1}{2}>", objXmlParent.GetAttribute("id"), strParentID, strItemParameters)

            writer.Write("<div class=""ch"">")
            ' The label attribute is passed through GlobalizationManager.GetString before it is
            ' written as the heading.
            writer.Write("<h4>{0}</h4>", GlobalizationManager.GetString(objXmlParent.GetAttribute("label")))
            writer.Write("<div class=""cmd"">")
            writer.Write("<a href=""javascript:KillContextMenu();"" class=""close"">{0}</a>", Resources.incentive.Close)
            If Not String.IsNullOrEmpty(strMenuParentID) Then
                writer.Write(" <a href=""javascript:ContextMenu_DisplayMenu('{0}');"" class=""back"">{1}</a>", strMenuParentID, Resources.incentive.BackLink)
            End If
            writer.Write("</div>")
            writer.Write("</div>")

            writer.Write("<div class=""cc"">")

            If String.IsNullOrEmpty(objXmlParent.GetAttribute("src")) Then
                writer.Write("<ul>")
                Dim strShowOnTag As String
                ' Every child node is cast to XmlElement, so a menu with a src-less body must
                ' contain only element children; XML comments or text there would make the loop
                ' throw.
                For Each objXmlChildItem As XmlElement In objXmlParent.ChildNodes
                    ' Items without allowfiles are always shown; allowfiles "1" shows only when
                    ' AllowFiles is true, and any other value hides the item.
                    If objXmlChildItem.Name = "item" AndAlso (String.IsNullOrEmpty(objXmlChildItem.GetAttribute("allowfiles")) OrElse (objXmlChildItem.GetAttribute("allowfiles").Equals("1") AndAlso AllowFiles)) Then
                        strShowOnTag = ""
                        If Not String.IsNullOrEmpty(objXmlChildItem.GetAttribute("tag")) Then
                            strShowOnTag = String.Format(" showontag=""{0}""", objXmlChildItem.GetAttribute("tag"))
                        End If

                        If String.IsNullOrEmpty(objXmlChildItem.GetAttribute("action")) Then
                            ' An item without an action opens a submenu, and its first child must
                            ' be the nested menu element whose id is used; an empty item writes
                            ' nothing.
                            If objXmlChildItem.ChildNodes.Count > 0 Then
                                writer.Write("<li{1}><a href=""javascript:ContextMenu_DisplayMenu('{0}');"">{2}</a></li>", DirectCast(objXmlChildItem.ChildNodes.Item(0), XmlElement).GetAttribute("id"), strShowOnTag, GlobalizationManager.GetString(objXmlChildItem.GetAttribute("label")))
                            End If
                        Else
                            ' A function attribute is written as the onclick script itself;
                            ' otherwise the action and requirestool values are passed to
                            ' ContextMenu_ExecuteFunction.
                            If Not String.IsNullOrEmpty(objXmlChildItem.GetAttribute("function")) Then
                                writer.Write("<li{1}><a href=""#"" onclick=""{0}"">{2}</a></li>", objXmlChildItem.GetAttribute("function"), strShowOnTag, GlobalizationManager.GetString(objXmlChildItem.GetAttribute("label")))
                            Else
                                writer.Write("<li{2}><a href=""#"" onclick=""ContextMenu_ExecuteFunction('{0}', '{1}');"">{3}</a></li>", objXmlChildItem.GetAttribute("action"), objXmlChildItem.GetAttribute("requirestool"), strShowOnTag, GlobalizationManager.GetString(objXmlChildItem.GetAttribute("label")))
                            End If
                        End If
                    ElseIf objXmlChildItem.Name = "separator" Then
                        ' A separator closes the current list, draws a rule and opens a new list,
                        ' so items on both sides stay inside ul tags.
                        writer.Write("</ul><hr /><ul>")
                    End If
                Next
                writer.Write("</ul>")
            Else
                ' The iframe starts on a loading page and is named like its menu block, so script
                ' can target it by name.
                writer.Write("<iframe name=""contextmenu_{1}"" width=""100%"" height=""100%"" border=""0"" frameborder=""0"" scrolling=""no"" src=""{0}controls/contextmenu/loading.htm""></iframe>", PathHelper.RootUrl, objXmlParent.GetAttribute("id"))
            End If

            writer.Write("</div>")
            writer.Write("</div>")
        End Sub

#End Region
    End Class
End Namespace
