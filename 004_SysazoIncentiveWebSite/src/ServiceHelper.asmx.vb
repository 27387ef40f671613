Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports System.ComponentModel
Imports System.Text
Imports System.Web
Imports System.Web.Services
Imports System.Web.Script.Services

<System.Web.Services.WebService(Namespace:="http://sysazo.com/incentive/services")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<ScriptService()> _
<ToolboxItem(False)> _
Public Class ServiceHelper
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' Holds the JSON text that GetTree and the recursive PopulateTree append to, in call order. It
    ''' is never cleared, so each instance builds one tree.
    ''' </summary>
    Private m_objOutput As New StringBuilder()
    ''' <summary>
    ''' Holds the IDs of the current page's ancestors. It is filled only when GetTree gets Root =
    ''' -1, and PopulateTree expands any node whose ID appears here on that first request.
    ''' </summary>
    Private m_arrParentPages As New List(Of Integer)
    ''' <summary>
    ''' Stays Nothing, meaning the default child order, unless the "general.sortsubpages" setting is
    ''' non-empty. It is passed to every sorted GetChildren call in the tree.
    ''' </summary>
    Private m_colSortOrder As List(Of SortItem) = Nothing
    Private m_intCurrentPageID As Integer
    Private m_blnFirstRun As Boolean = True

    ''' <summary>
    ''' Set the timezone for the userid and clientid. Do it on server-side since the server-variable
    ''' can differ from the client-variable
    ''' </summary>
    ''' <param name="Timezone">Offset in minutes</param>
    <WebMethod(EnableSession:=True)> _
    Public Function SetTimezone(ByVal Timezone As Int16) As Boolean
        Dim objResult As Boolean = False

        ' Only a signed-in user gets the cookie; anyone else gets False and the response is left
        ' unchanged.
        If UserManager.CurrentUser IsNot Nothing AndAlso IsNumeric(Timezone) Then
            Dim objCookie As New HttpCookie("timezone", Timezone.ToString())
            With objCookie
                .Path = "/"
                ' The cookie lasts one year and has path "/", so every page on the site receives
                ' it.
                .Expires = DateAdd("yyyy", 1, Now)
            End With

            ' If this response already carries a "timezone" cookie, SetCookie replaces it instead
            ' of adding a second one.
            If Array.IndexOf(Context.Response.Cookies.AllKeys, "timezone") >= 0 Then
                Context.Response.SetCookie(objCookie)
            Else
                Context.Response.Cookies.Add(objCookie)
            End If

            objResult = True
        End If

        Return objResult
    End Function

    <WebMethod()> _
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Function AutoComplete(ByVal q As String, ByVal limit As Integer) As String
        ' Returns a JSON array of matching tag names as a string. For example, tags a and b\c give
        ' ["a","b\\c"].
        Dim list As IList(Of Tag) = ContentManager.GetSearchCloud(Space.Wiki, q, limit)

        Dim sb As New StringBuilder
        sb.Append("[")
        For Each t As Tag In list
            sb.AppendFormat("""{0}"",", Clean(t.Name))
        Next
        ' Drops the trailing comma. With no tags, sb holds only "[" (length 1), so nothing is
        ' removed and the result is "[]".
        If sb.Length > 1 Then sb.Remove(sb.Length - 1, 1)
        sb.Append("]")

        Return sb.ToString()
    End Function

    <WebMethod()> _
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Function GetTree(ByVal Root As Integer, ByVal RootPage As Integer, ByVal CurrentPage As Integer) As String
        ' Root = -1 is the initial load: it emits a one-element array for RootPage with the path
        ' to CurrentPage expanded. Any other Root returns just that node's children array, for
        ' lazy expansion.
        m_intCurrentPageID = CurrentPage

        If Not String.IsNullOrEmpty(SettingsManager.Get("general.sortsubpages", "")) Then
            m_colSortOrder = New List(Of SortItem)
            m_colSortOrder.Add(ContentHelper.GetArticlesSortOrder(SettingsManager.Get("general.sortsubpages", "")))
        End If

        If Root = -1 Then
            For Each objItem As Content In ContentManager.GetParents(CurrentPage)
                m_arrParentPages.Add(objItem.ID)
            Next

            Dim colResult As List(Of Content) = ContentManager.GetChildren(RootPage, ContentType.Article, 0, 0, 0, m_colSortOrder)
            Dim objPage As Content = ContentManager.Get(RootPage)

            ' If RootPage does not exist, nothing is written and the method returns an empty
            ' string.
            If objPage IsNot Nothing Then
                m_objOutput.AppendFormat("[{{""text"": ""{0}"", ""link"": ""{1}""", Clean(objPage.Title), Clean(objPage.Url))

                If m_intCurrentPageID = objPage.ID Then
                    m_objOutput.Append(",""classes"": ""selected""")
                End If

                ' The children key is written only when the root has children. PopulateTree then
                ' writes the array, and "}]" closes the root object and the outer array.
                If colResult.Count > 0 Then
                    m_objOutput.Append(", ""expanded"": true,""children"": ")
                    PopulateTree(RootPage, True)
                    m_objOutput.Append("}]")
                Else
                    m_objOutput.Append("}]")
                End If
            End If
        Else
            PopulateTree(Root, False)
        End If

        Return m_objOutput.ToString()
    End Function

    ''' <summary>
    ''' Writes a JSON array of intRoot's Article children. It recurses into ancestors (first request
    ''' only) and into the current page. Other nodes with children get "id" and "hasChildren", so
    ''' the client can later call GetTree with that id as Root.
    ''' </summary>
    Private Sub PopulateTree(ByVal intRoot As Integer, ByVal blnIsFirstRequest As Boolean)
        Dim intCounter As Integer = 0

        m_objOutput.Append("[")

        Dim colItems As List(Of Content) = ContentManager.GetChildren(intRoot, ContentType.Article, 0, 0, 0, m_colSortOrder)
        For Each objItem As Content In colItems
            ' A separate unsorted GetChildren call per item, used only to learn whether the item
            ' has children.
            Dim blnHasChildren As Boolean = ContentManager.GetChildren(objItem.ID, ContentType.Article).Count > 0

            m_objOutput.AppendFormat("{{""text"": ""{0}"", ""link"": ""{1}""", Clean(objItem.Title), Clean(objItem.Url))

            If m_intCurrentPageID = objItem.ID Then
                m_objOutput.Append(",""classes"": ""selected""")
            End If

            If blnIsFirstRequest = True AndAlso m_arrParentPages.Contains(objItem.ID) Then
                m_objOutput.Append(",""expanded"": true,""children"":")
                PopulateTree(objItem.ID, blnIsFirstRequest)
            ElseIf blnHasChildren = True AndAlso m_intCurrentPageID = objItem.ID Then
                m_objOutput.Append(",""expanded"": true,""children"":")
                PopulateTree(objItem.ID, blnIsFirstRequest)
            Else
                If blnHasChildren = True Then
                    m_objOutput.AppendFormat(",""id"": ""{0}"", ""hasChildren"": true", objItem.ID)
                End If
            End If

            intCounter += 1
            m_objOutput.Append("}")

            ' Adds a comma after every item except the last. For three items, commas follow the
            ' first and second.
            If intCounter <> colItems.Count Then
                m_objOutput.Append(",")
            End If
        Next

        m_objOutput.Append("]")
    End Sub

    Private Function Clean(ByVal strInput As String) As String
        ' Backslashes are escaped before quotes so the backslashes added for quotes are not
        ' doubled. For example, a"b\ becomes a\"b\\.
        Return strInput.Replace("\", "\\").Replace("""", "\""")
    End Function

End Class
