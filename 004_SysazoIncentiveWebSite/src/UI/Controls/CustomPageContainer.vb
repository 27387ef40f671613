' Hosts one user control chosen by template name, to make up the body of a custom page. The
' Template property takes its value first from the property, then from ViewState, then from the
' "template" query string value. OnInit falls back to the current content's template and maps the
' name to a control file. It then loads that control and adds it as a child under a fixed ID,
' where CustomPageControl exposes it.
Imports System.Web.UI
Imports System.IO
Imports System.Web
Imports Sysazo.Incentive.Web.Helper

Namespace UI.Controls
    <ParseChildren(False)> _
    Public Class CustomPageContainer
        Inherits WebControlBase

#Region "Constructor"

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region "Members"

        Private m_objCustomPage As Control
        Private m_strTemplate As String

#End Region

#Region " Properties "


        Public Property Template() As String
            Get
                ' The resolved name is cached in the field and in ViewState, so a postback keeps
                ' the template from the first request even if the query string changes; an empty
                ' query value is stored as Nothing.
                If String.IsNullOrEmpty(m_strTemplate) Then
                    If ViewState("Template") Is Nothing Then
                        m_strTemplate = HttpContext.Current.Request.QueryString("template")
                        If String.IsNullOrEmpty(m_strTemplate) Then
                            m_strTemplate = Nothing
                        End If
                        ViewState("Template") = m_strTemplate
                    Else
                        m_strTemplate = ViewState("Template").ToString
                    End If
                End If
                Return m_strTemplate
            End Get
            Set(ByVal value As String)
                m_strTemplate = value
                ViewState("Template") = Value
            End Set
        End Property

        Public ReadOnly Property CustomPageControl() As Control
            Get
                Return m_objCustomPage
            End Get
        End Property
#End Region

#Region " Protected Overrides "

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)

            ' When no template is given and the action is not "add", the current content's
            ' template is used. This needs a PageBase page with current content, or CurrentContent
            ' throws.
            If String.IsNullOrEmpty(Me.Template) AndAlso Action <> "add" Then
                ' template not passed with a query string as an option for static menu controls. 
                ' use template from content
                Me.Template = CurrentContent.Template
            End If

            ' "usercontent" loads its control only if the file exists on disk; otherwise no
            ' control is added.
            If Template = "usercontent" Then
                If File.Exists(String.Format("{0}public/custompage/UserContent.ascx", PathHelper.RootDir)) Then
                    m_objCustomPage = DirectCast(Page.LoadControl("~/public/custompage/UserContent.ascx"), CustomPageBase)
                End If
            ElseIf Not String.IsNullOrEmpty(Me.Template) AndAlso CustomPage.Definitions.ContainsKey(Me.Template) Then
                ' Each loaded control must derive from CustomPageBase or the DirectCast throws.
                m_objCustomPage = DirectCast(Page.LoadControl(CustomPage.Definitions(Me.Template).Control), CustomPageBase)
            Else
                m_objCustomPage = DirectCast(Page.LoadControl("~/public/custompage/DefaultContent.ascx"), CustomPageBase)
            End If

            If m_objCustomPage IsNot Nothing Then
                ' The fixed ID gives the child a stable naming-container ID, so its postback data
                ' and state map back to it across requests.
                m_objCustomPage.ID = "ctlCustomControl"
                Me.Controls.Add(m_objCustomPage)
            End If

        End Sub

#End Region

    End Class
End Namespace
