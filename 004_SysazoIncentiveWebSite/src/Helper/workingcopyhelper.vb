' Keeps a per-user draft of one content item in the user's profile attributes, stored as a small
' XML document. WorkingCopyHelper is bound to one Content and one User when it is constructed.
' Save, Remove and Get all use the same profile key, built from the content ID, and writes are
' saved through UserManager.Update. Save serializes the draft with CreateXmlDocument and Get reads
' it back with LoadXmlDocument, so both must use the same element names under the workingcopy
' root.
Imports Sysazo.Incentive.Configuration
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Data
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.UI.Managers
Imports System.Web
Imports System.Xml

Namespace Helper
	''' <summary>
	''' Plain data holder for one draft. Get fills every field from the stored XML, and Save may
	''' overwrite CreatedDate and Version before storing it.
	''' </summary>
	Public Class WorkingCopyItem
		Public Name As String
		Public Description As String
		Public Body As String
		Public Version As String
		Public CreatedDate As Date

		Public Sub New()
		End Sub

		''' <summary>
		''' CreatedDate is set in UTC at construction; the parameterless constructor leaves it at
		''' its default value.
		''' </summary>
		Public Sub New(ByVal Name As String, ByVal Description As String, ByVal Body As String, ByVal Version As String)
			Me.Name = Name
			Me.Description = Description
			Me.Body = Body
			Me.Version = Version
			Me.CreatedDate = Date.UtcNow
		End Sub
	End Class

	Public Class WorkingCopyHelper
		Private m_objContent As Content
		Private m_objUser As User

		Public Sub New(ByVal ContentToUpdate As Content, ByVal User As User)
			m_objContent = ContentToUpdate
			m_objUser = User
		End Sub

		Public Function Save(ByVal Item As WorkingCopyItem, ByVal Force As Boolean) As WorkingCopyItem
			' The empty branch falls through, so a body that differs from the saved content's body
			' is always stored. An equal body removes any stored draft and returns Nothing, unless
			' Force is set, in which case the draft is stored anyway.
			If m_objContent IsNot Nothing AndAlso Not Item.Body.Equals(m_objContent.Body) Then

			ElseIf Not Force Then
				Remove()
				Return Nothing
			End If

			Dim objCurrentWorkingCopy = [Get]()
			If objCurrentWorkingCopy IsNot Nothing Then
				' Without Force, an unchanged name, description and body return the stored draft
				' as it is. No profile write happens, and the draft keeps its original CreatedDate
				' and Version.
				If Not Force AndAlso objCurrentWorkingCopy.Name.Equals(Item.Name) AndAlso objCurrentWorkingCopy.Description.Equals(Item.Description) AndAlso objCurrentWorkingCopy.Body.Equals(Item.Body) Then
					Return objCurrentWorkingCopy
				End If
				Item.CreatedDate = Date.UtcNow
				' A changed draft gets a fresh timestamp but keeps the stored draft's version.
				' When there is no stored draft, the caller's Version and CreatedDate are kept.
				Item.Version = objCurrentWorkingCopy.Version
			End If

			m_objUser.Profile.Attributes("workingcopy.content." & m_objContent.ID) = CreateXmlDocument(Item).OuterXml
			UserManager.Update(m_objUser, False)
			Return Item
		End Function

		Public Sub Remove()
			' Get parses the stored value, so only a non-empty attribute leads to removal and a
			' profile update.
			If [Get]() IsNot Nothing Then
				m_objUser.Profile.Attributes.Remove("workingcopy.content." & m_objContent.ID)
				UserManager.Update(m_objUser, False)
			End If

		End Sub

		Public Function [Get]() As WorkingCopyItem
			' A user without a profile and an empty attribute both count as no draft.
			If m_objUser.Profile Is Nothing OrElse String.IsNullOrEmpty(m_objUser.Profile.Attributes("workingcopy.content." & m_objContent.ID)) Then
				Return Nothing
			End If

			Return LoadXmlDocument(m_objUser.Profile.Attributes("workingcopy.content." & m_objContent.ID))
		End Function

		Private Function CreateXmlDocument(ByVal objItem As WorkingCopyItem) As XmlDocument
			Dim objXmlDocument As New XmlDocument
			Dim objElement As XmlNode

			objXmlDocument.AppendChild(objXmlDocument.CreateElement("workingcopy"))
			objElement = objXmlDocument.DocumentElement.AppendChild(objXmlDocument.CreateElement("version"))
			objElement.AppendChild(objXmlDocument.CreateCDataSection(objItem.Version))
			objElement = objXmlDocument.DocumentElement.AppendChild(objXmlDocument.CreateElement("name"))
			AppendCData(objXmlDocument, objElement, objItem.Name)
			objElement = objXmlDocument.DocumentElement.AppendChild(objXmlDocument.CreateElement("description"))
			AppendCData(objXmlDocument, objElement, objItem.Description)
			objElement = objXmlDocument.DocumentElement.AppendChild(objXmlDocument.CreateElement("body"))
			AppendCData(objXmlDocument, objElement, objItem.Body)
			objElement = objXmlDocument.DocumentElement.AppendChild(objXmlDocument.CreateElement("createddate"))
			objElement.AppendChild(objXmlDocument.CreateCDataSection(PageHelper.ConvertToXmlDate(objItem.CreatedDate)))

			Return objXmlDocument
		End Function

		''' <summary>
		''' Example: for "a]]&gt;b", IndexOf finds position 1, so "a]]" becomes the first section
		''' and the rest, "&gt;b", becomes the second. Reading InnerText joins the sections back
		''' into "a]]&gt;b".
		''' </summary>
		Private Shared Sub AppendCData(ByVal objXmlDocument As XmlDocument, ByVal objElement As XmlNode, ByVal strText As String)
			' "]]>" cannot appear inside one CDATA section, so the text is split across sections there.
			Dim intStart As Integer = 0
			If strText IsNot Nothing Then
				Dim intPos As Integer = strText.IndexOf("]]>", StringComparison.Ordinal)
				While intPos >= 0
					objElement.AppendChild(objXmlDocument.CreateCDataSection(strText.Substring(intStart, intPos + 2 - intStart)))
					intStart = intPos + 2
					intPos = strText.IndexOf("]]>", intStart, StringComparison.Ordinal)
				End While
				strText = strText.Substring(intStart)
			End If
			objElement.AppendChild(objXmlDocument.CreateCDataSection(strText))
		End Sub

		Private Function LoadXmlDocument(ByVal strXml As String) As WorkingCopyItem
			Dim objXmlDocument As New XmlDocument
			Dim objItem As New WorkingCopyItem

			' Clearing the resolver stops LoadXml from fetching any external DTD or entity that
			' the stored string refers to.
			objXmlDocument.XmlResolver = Nothing
			objXmlDocument.LoadXml(strXml)
			With objItem
				' InnerText joins all the CDATA sections written by AppendCData. Each of the five
				' elements must be present, or the member access on the missing node throws.
				.Body = objXmlDocument.SelectSingleNode("workingcopy/body").InnerText
				.CreatedDate = PageHelper.ConvertFromXmlDate(objXmlDocument.SelectSingleNode("workingcopy/createddate").InnerText)
				.Description = objXmlDocument.SelectSingleNode("workingcopy/description").InnerText
				.Name = objXmlDocument.SelectSingleNode("workingcopy/name").InnerText
				.Version = objXmlDocument.SelectSingleNode("workingcopy/version").InnerText
			End With

			Return objItem
		End Function
	End Class
End Namespace
