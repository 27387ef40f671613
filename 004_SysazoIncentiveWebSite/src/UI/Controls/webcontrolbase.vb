' Base for the site's web controls that gives them access to the hosting page's state. An Init
' handler stores the page when it derives from PageBase. The CurrentContent, CurrentContentName
' and Action properties read that stored page. PageHelper falls back to a private instance when
' the page is not a PageBase, and CustomPage lazily creates one manager per control.
Imports Sysazo.Incentive.Web.CustomPage
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Web.UI.Managers

Namespace UI.Controls
    Public Class WebControlBase
        Inherits System.Web.UI.WebControls.WebControl

        Private m_strPageID As String
        Private m_strContentID As String
        Private m_objPageBase As PageBase
        Private m_objPageHelper As PageHelper
        Private m_objThemeManager As ThemeManager

        Private m_objCustomPageManager As CustomPageManager

#Region " Constructor "

        Public Sub New()
        End Sub

#End Region

#Region " Shadows Functions "

        ''' <summary>
        ''' Subclasses that override OnInit and call MyBase.OnInit first get this handler run before
        ''' their own code, which is why CustomPageContainer can read Action during its Init.
        ''' </summary>
        Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
            If TypeOf Me.Page Is PageBase Then
                m_objPageBase = CType(Page, PageBase)
            End If
        End Sub

#End Region

#Region " Properties "

        Public ReadOnly Property PageHelper() As PageHelper
            Get
                ' A PageBase page's own helper is shared; on any other page each control creates
                ' its own helper with Nothing passed to it.
                If TypeOf Me.Page Is PageBase Then
                    Return DirectCast(Me.Page, PageBase).PageHelper
                End If
                If m_objPageHelper Is Nothing Then
                    m_objPageHelper = New PageHelper(Nothing)
                End If
                Return m_objPageHelper
            End Get
        End Property

        ' Sets the parent page if control is a subcontrol
        Public ReadOnly Property ParentPage() As PageBase
            Get
                Return m_objPageBase
            End Get
        End Property

        ' Sets the currentcontent if a content is selected
        Public ReadOnly Property CurrentContent() As Content
            Get
                ' Valid only after Init on a PageBase page; before that, or on any other page, the
                ' stored page is Nothing and this call throws.
                Return m_objPageBase.CurrentContent
            End Get
        End Property

        ' Sets the name of the current content
        Public ReadOnly Property CurrentContentName() As String
            Get
                Return m_objPageBase.CurrentContentName
            End Get
        End Property

        Public ReadOnly Property Action() As String
            Get
                ' Has the same need as CurrentContent: Init must have run on a PageBase page.
                Return m_objPageBase.Action
            End Get
        End Property

        Public ReadOnly Property CustomPage() As CustomPageManager
            Get
                ' Created on first use and kept for the control's lifetime, so repeated calls
                ' share one manager.
                If m_objCustomPageManager Is Nothing Then
                    m_objCustomPageManager = New CustomPageManager
                End If
                Return m_objCustomPageManager
            End Get
        End Property

#End Region

    End Class
End Namespace
