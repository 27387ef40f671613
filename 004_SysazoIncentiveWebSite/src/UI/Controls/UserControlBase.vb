' Base class for the site's user controls, giving them the hosting PageBase's helper, current
' content and action. Page_Init keeps a reference to the host page only when it is a PageBase.
' CurrentContent, CurrentContentName and Action read from that reference, so they work only after
' Init on such a page. PageHelper falls back to a PageHelper it creates itself, with no page, when
' the host is any other Page.
Imports System.Web.UI
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.Site.Helper

Namespace UI.Controls
	Public Class UserControlBase
		Inherits System.Web.UI.UserControl

		Private m_objPageBase As PageBase
		Private m_objPageHelper As PageHelper
        Private m_objThemeManager As ThemeManager
		Public Sub New()
		End Sub

		Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
			If TypeOf Me.Page Is PageBase Then
				m_objPageBase = Page
			End If
		End Sub

		Public ReadOnly Property PageHelper As PageHelper
			Get
				If TypeOf Me.Page Is PageBase Then
					Return CType(Me.Page, PageBase).PageHelper
				Else
					If m_objPageHelper Is Nothing Then
						m_objPageHelper = New PageHelper(Nothing)
					End If
					Return m_objPageHelper
				End If

			End Get
		End Property

		Public ReadOnly Property ParentPage As PageBase
			Get
				Return m_objPageBase
			End Get
		End Property

        Public ReadOnly Property CurrentContent() As Content
            Get
                Return m_objPageBase.CurrentContent
            End Get
        End Property

        Public ReadOnly Property CurrentContentName() As String
            Get
                Return m_objPageBase.CurrentContentName
            End Get
        End Property

        Public ReadOnly Property Action As String
            Get
                Return m_objPageBase.Action
            End Get
        End Property

		Public Sub DisplayMessage(ByVal Message As String, ByVal IsAjaxRequest As Boolean)
			' Both overloads cast Page directly, so the host page must be a PageBase.
			CType(Me.Page, PageBase).DisplayMessage(Message, IsAjaxRequest)
		End Sub

		Public Sub DisplayMessage(ByVal Message As String)
			CType(Me.Page, PageBase).DisplayMessage(Message)
		End Sub
	End Class
End Namespace
