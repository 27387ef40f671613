' Base class for the site's master pages. When the content page derives from PageBase, PageHelper
' and PolicyManager come from that page; otherwise the master page creates its own instances once
' and caches them. CurrentContent and CurrentContentName are read directly from the PageBase.
' ShowSearch and BodyCssClass act on controls that the derived master page's markup must provide
' under the IDs ctlSearch and body. SelectedMenu and HelpID are plain stored values for other code
' to read.
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Site.Helper

Namespace UI
    Public MustInherit Class MasterPageBase
        Inherits System.Web.UI.MasterPage

        Private m_objPolicyManager As Managers.PolicyManager
        Private m_strSelectedMenu As String

        Private m_objPageHelper As PageHelper

        Private m_strHelpID As String

        Protected Sub New()
        End Sub

        Public ReadOnly Property PageHelper As PageHelper
            Get
                If TypeOf Me.Page Is PageBase Then
                    Return CType(Me.Page, PageBase).PageHelper
                Else
                    If m_objPageHelper Is Nothing Then
                        ' Passing Nothing gives a PageHelper that is not tied to a page; it is
                        ' created once and reused on later calls.
                        m_objPageHelper = New PageHelper(Nothing)
                    End If
                    Return m_objPageHelper
                End If

            End Get
        End Property

        Public ReadOnly Property PolicyManager As Managers.PolicyManager
            Get
                If TypeOf Me.Page Is PageBase Then
                    Return CType(Me.Page, PageBase).PolicyManager
                Else
                    If m_objPolicyManager Is Nothing Then
                        m_objPolicyManager = New Managers.PolicyManager
                    End If
                    Return m_objPolicyManager
                End If
            End Get
        End Property

        Public ReadOnly Property CurrentContent() As Content
            Get
                ' Unlike PageHelper and PolicyManager, these two properties cast Page directly, so
                ' the content page must be a PageBase.
                Return CType(Me.Page, PageBase).CurrentContent
            End Get
        End Property

        Public ReadOnly Property CurrentContentName() As String
            Get
                Return CType(Me.Page, PageBase).CurrentContentName
            End Get
        End Property

        Public Property SelectedMenu As String
            Get
                Return m_strSelectedMenu
            End Get
            Set(ByVal value As String)
                m_strSelectedMenu = value
            End Set
        End Property

        Public Property ShowSearch As Boolean
            Get
                ' FindControl searches this master page's naming container; if no control named
                ' ctlSearch exists, the Visible access throws.
                Return Me.FindControl("ctlSearch").Visible
            End Get
            Set(ByVal value As Boolean)
                Me.FindControl("ctlSearch").Visible = value
            End Set
        End Property

        Public Property BodyCssClass As String
            Get
                ' The body element must be a server-side HtmlGenericControl with ID body for this
                ' cast and the class attribute access to work.
                Return CType(Me.FindControl("body"), System.Web.UI.HtmlControls.HtmlGenericControl).Attributes("class")
            End Get
            Set(ByVal value As String)
                CType(Me.FindControl("body"), System.Web.UI.HtmlControls.HtmlGenericControl).Attributes("class") = value
            End Set
        End Property

        Public Property HelpID As String
            Get
                Return m_strHelpID
            End Get
            Set(ByVal value As String)
                m_strHelpID = value
            End Set
        End Property
    End Class
End Namespace
