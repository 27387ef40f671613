' Base class for editable custom page controls. Derived controls implement GetContent to load
' settings and SetContent to store them. This class holds the edit form's controls and an
' in-memory XML document whose root element is named content. Page data is read and written as
' named nodes in that document through the NodeValue indexer for text and NodeXmlValue for markup,
' and as a whole through TextContent and XmlContent. TextContent's getter first rewrites href and
' src values that start with the configured root URL so that they start with PathHelper.RootUrl.
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Configuration
Imports Sysazo.Incentive.Data
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.Site.UI.Managers
Imports Sysazo.Incentive.Web.UI.Managers
Imports System.Web.UI
Imports System.Xml

Namespace UI
    Public MustInherit Class CustomPageBase
        Inherits UserControlBase

        ''' <summary>
        ''' The constructor gives this document an empty content root, and every node accessor below
        ''' relies on DocumentElement existing.
        ''' </summary>
        Private m_objDocument As New XmlDocument

        Private m_objTitle As System.Web.UI.WebControls.TextBox
        Private m_objDescription As System.Web.UI.WebControls.TextBox
        Private m_objTags As System.Web.UI.WebControls.TextBox
        Private m_objAllowComments As CheckBox
        Private m_objContent As Content
        Private m_blnIsPreview As Boolean

        Private m_objFromDatePicker As DatePicker
        Private m_objToDatePicker As DatePicker
        Private m_objChangeDescription As System.Web.UI.WebControls.TextBox
        Private m_objNoNotification As CheckBox


		Public Sub New()
			m_objDocument.AppendChild(m_objDocument.CreateElement("content"))
		End Sub

		''' <summary>
		''' Loaded from the current content's attributes on first read, unless a value was assigned
		''' before that.
		''' </summary>
		Private m_objAttributes As AttributeDictionary

		Public Property Title() As System.Web.UI.WebControls.TextBox
			Get
				Return m_objTitle
			End Get
			Set(ByVal value As System.Web.UI.WebControls.TextBox)
				m_objTitle = Value
			End Set
		End Property

		Public Property Description() As System.Web.UI.WebControls.TextBox
			Get
				Return m_objDescription
			End Get
			Set(ByVal value As System.Web.UI.WebControls.TextBox)
				m_objDescription = Value
			End Set
		End Property

		Public Property Tags() As System.Web.UI.WebControls.TextBox
			Get
				Return m_objTags
			End Get
			Set(ByVal value As System.Web.UI.WebControls.TextBox)
				m_objTags = Value
			End Set
		End Property

		Public Property AllowComments() As Controls.CheckBox
			Get
				Return m_objAllowComments
			End Get
			Set(ByVal value As Controls.CheckBox)
				m_objAllowComments = Value
			End Set
		End Property

        Public Property NoNotification() As Controls.CheckBox
            Get
                Return m_objNoNotification
            End Get
            Set(ByVal value As Controls.CheckBox)
                m_objNoNotification = Value
            End Set
        End Property

		Public Property FromDatePicker As DatePicker
			Get
				Return m_objFromDatePicker
			End Get
			Set(ByVal value As DatePicker)
				m_objFromDatePicker = Value
			End Set
		End Property

		Public Property ToDatePicker As DatePicker
			Get
				Return m_objToDatePicker
			End Get
			Set(ByVal value As DatePicker)
				m_objToDatePicker = Value
			End Set
		End Property

		Public Property ChangeDescription As System.Web.UI.WebControls.TextBox
			Get
				Return m_objChangeDescription
			End Get
			Set(ByVal value As System.Web.UI.WebControls.TextBox)
				m_objChangeDescription = Value
			End Set
		End Property

        Public Property ContentPage As Content
            Get
                Return m_objContent
            End Get
            Set(ByVal value As Content)
                m_objContent = Value
            End Set
        End Property

        ''' <summary>
        ''' Empty by default; derived classes can override it to act on content after it has been
        ''' updated.
        ''' </summary>
        Public Overridable Sub AfterUpdate(ByVal UpdatedContent As Content)

        End Sub

        Public Property TextContent As String
            Get
                ' The rewrite changes the stored document in place, so its effect remains after
                ' the first read.
                CleanupXml(m_objDocument, "href")
                CleanupXml(m_objDocument, "src")
                Return m_objDocument.DocumentElement.InnerXml
            End Get
            Set(ByVal Value As String)
                ' Nothing or an empty value clears the document. Malformed markup also clears it,
                ' then logs the error and rethrows, so the previous content is not kept.
                Try
                    If Not String.IsNullOrEmpty(Value) Then
                        m_objDocument.DocumentElement.InnerXml = Value
                    Else
                        m_objDocument.DocumentElement.InnerXml = ""
                    End If
                Catch ex As Exception
                    m_objDocument.DocumentElement.InnerXml = ""
                    LoggingManager.Log("An error occurred when trying to load the Xhtml data from the editor into the TextContent property.", ex)
                    Throw
                End Try
            End Set
        End Property

        Public Property AttributesContent As AttributeDictionary
            Get
                ' CurrentContent comes from the host PageBase, so the first read requires such a
                ' page with its content already resolved.
                If m_objAttributes Is Nothing Then m_objAttributes = CurrentContent.Attributes
                Return m_objAttributes
            End Get
            Set(ByVal Value As AttributeDictionary)
                m_objAttributes = Value
            End Set
        End Property

		Public Property IsPreview As Boolean
			Get
				Return m_blnIsPreview
			End Get
			Set(ByVal value As Boolean)
				m_blnIsPreview = value
			End Set
		End Property

		Public Property XmlContent As XmlElement
			Get
				Return m_objDocument.DocumentElement
			End Get
			Set(ByVal value As XmlElement)
                ' Only the children of the given element are copied; the root stays named content
                ' and does not take the argument's own attributes.
                m_objDocument.DocumentElement.InnerXml = Value.InnerXml
			End Set
		End Property

		Default Public Property NodeValue(ByVal NodeName As String, ByVal AttributeName As String, ByVal AttributeValue As String) As String
			Get
				Dim objNode As XmlNode

                ' Returns Nothing when no node matches, so callers can tell a missing node from an
                ' empty one.
                objNode = GetNode(NodeName, AttributeName, AttributeValue)
                If objNode IsNot Nothing Then
                    Return objNode.InnerText
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As String)
                Dim objNode As XmlNode

                objNode = GetNode(NodeName, AttributeName, AttributeValue)
                If objNode IsNot Nothing Then
                objNode.InnerText = Value
                Else
                    ' A missing node is added directly under the root, with the attribute set only
                    ' when a name is given. A later lookup with the same name and attribute then
                    ' finds this node.
                    objNode = m_objDocument.DocumentElement.AppendChild(m_objDocument.CreateElement(NodeName)) 
                    If Not String.IsNullOrEmpty(AttributeName) Then CType(objNode, XmlElement).SetAttribute(AttributeName, AttributeValue)
                objNode.InnerText = Value
                End If
		End Set
		End Property

		Default Public Property NodeValue(ByVal NodeName As String) As String
			Get
                ' Uses no attribute filter, so the first element with that name anywhere in the
                ' document is used.
                Return NodeValue(NodeName, Nothing, Nothing)
            End Get
            Set(ByVal value As String)
                NodeValue(NodeName, Nothing, Nothing) = value
            End Set
        End Property

		Public Property NodeXmlValue(ByVal NodeName As String) As String
			Get
				Return NodeXmlValue(NodeName, Nothing, Nothing)
			End Get
			Set(ByVal Value As String)
				NodeXmlValue(NodeName, Nothing, Nothing) = Value
			End Set
		End Property

		Public Property NodeXmlValue(ByVal NodeName As String, ByVal AttributeName As String, ByVal AttributeValue As String) As String
			Get
				Dim objNode As XmlNode

                objNode = GetNode(NodeName, AttributeName, AttributeValue)
				If objNode IsNot Nothing Then
					Return objNode.InnerXml
                Else
                    Return Nothing
				End If
			End Get
            Set(ByVal Value As String)
                Dim objNewDoc As New XmlDocument
                ' Wrapping the value in a temporary root lets it hold several top-level elements
                ' or text. Malformed markup throws here, before the stored document is touched.
                objNewDoc.LoadXml("<content>" & value & "</content>")

                Dim objNode As XmlNode

                objNode = GetNode(NodeName, AttributeName, AttributeValue)
                If objNode Is Nothing Then
                    objNode = m_objDocument.DocumentElement.AppendChild(m_objDocument.CreateElement(NodeName))
                    If Not String.IsNullOrEmpty(AttributeName) Then CType(objNode, XmlElement).SetAttribute(AttributeName, AttributeValue)
                End If
                ' Replaces the node's whole content with the parsed markup, copied into the stored
                ' document through InnerXml.
                objNode.InnerXml = objNewDoc.DocumentElement.InnerXml
		End Set
		End Property

		Private Overloads Function GetNode(ByVal strNode As String, ByVal strAttName As String, ByVal strAttValue As String) As XmlNode
            If String.IsNullOrEmpty(strAttName) Then
                ' The // prefix searches the whole document, so nested nodes also match and the
                ' first one in document order wins. Example: node item, attribute key and value a
                ' give //item[@key='a'].
                Return m_objDocument.DocumentElement.SelectSingleNode("//" & strNode)
            Else
                Return m_objDocument.DocumentElement.SelectSingleNode("//" & strNode & "[@" & strAttName & "='" & strAttValue & "']")
            End If
        End Function

        Private Sub CleanupXml(ByRef objXmlDocument As XmlDocument, ByVal strAttributeName As String)

            If Not objXmlDocument Is Nothing Then
                If objXmlDocument.DocumentElement Is Nothing Then
                    Return
                End If
                ' Example: if the configured root is R and a link is R followed by pages/a.aspx,
                ' it becomes PathHelper.RootUrl followed by pages/a.aspx.
                For Each elNode As XmlElement In m_objDocument.SelectNodes(String.Format("//*[@{0}]", strAttributeName))
                    ' Only the attribute value is lowercased for the prefix test; the configured
                    ' RootUrl is compared exactly as stored.
                    If Not String.IsNullOrEmpty(elNode.GetAttribute(strAttributeName)) AndAlso elNode.GetAttribute(strAttributeName).ToLower.StartsWith(IncentiveConfiguration.Current.RootUrl) Then
                        elNode.SetAttribute(strAttributeName, PathHelper.RootUrl & elNode.GetAttribute(strAttributeName).Substring(IncentiveConfiguration.Current.RootUrl.Length))
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Retrieves all settings from the database
        ''' </summary>
        ''' <remarks></remarks>
        Public MustOverride Sub GetContent()

        ''' <summary>
        ''' Stores the data
        ''' </summary>
        ''' <param name="Message">An optional message, can be shown after saving the data.</param>
        ''' <returns>Returns True if the save was successful, otherwise False.</returns>
        ''' <remarks></remarks>
        Public MustOverride Function SetContent(ByRef Message As String) As Boolean
    End Class
End Namespace
