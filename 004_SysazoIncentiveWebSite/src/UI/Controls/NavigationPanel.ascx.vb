Imports System.Web.UI.WebControls

Namespace UI.Controls

Public Class NavigationPanel
    Inherits UserControlBase

#Region " Private Properties "

    Private m_intPageSize As Integer

    Private m_objWidth As Unit
    Private m_strContainerCss As String = "resultinfo"

    Private m_strLinkCss As String = ""
    Private m_strDisabledLinkCss As String = ""

#End Region


#Region " Public Events "

    Public Event NavigationChanged(ByVal PageIndex As Integer)

#End Region


#Region " Public Properties "

    Public Property PageSize() As Integer
        Get
            Return Me.m_intPageSize
        End Get
        Set(ByVal value As Integer)
            Me.m_intPageSize = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that represents the width of the current control.
    ''' </summary>
    ''' <value>The width as <see cref="T:System.Web.UI.WebControls.Unit"/></value>
    ''' <remarks>Use this to set the developer defined style for the 
    ''' container.</remarks>
    Public Property Width() As Unit
        Get
            Return Me.m_objWidth
        End Get
        Set(ByVal value As Unit)
            Me.m_objWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the CSS style for the container.
    ''' </summary>
    ''' <value>A <see cref="T:System.String"/></value>
    ''' <remarks>The default value is "resultinfo".</remarks>
    Public Property ContainerCss() As String
        Get
            Return Me.m_strContainerCss
        End Get
        Set(ByVal value As String)
            Me.m_strContainerCss = value
        End Set
    End Property

    Public Property LinkCss() As String
        Get
            Return Me.m_strLinkCss
        End Get
        Set(ByVal value As String)
            Me.m_strLinkCss = value
        End Set
    End Property

    Public Property DisabledLinkCss() As String
        Get
            Return Me.m_strDisabledLinkCss
        End Get
        Set(ByVal value As String)
            Me.m_strDisabledLinkCss = value
        End Set
    End Property

#End Region


#Region " Protected Methods "

    ''' <summary>
    ''' Raises the <see cref="E:System.Web.UI.Control.Init"/> event.
    ''' </summary>
    ''' <param name="e">An <see cref="T:System.EventArgs"/> object that contains the event data.</param>
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)

        ' This runs at Init, so Width and ContainerCss must be set declaratively or before Init.
        ' Changes made later are not applied to the container.
        divContainer.Style.Add("width", Me.Width.ToString())
        divContainer.Attributes.Add("class", Me.ContainerCss)

        anchorPrevious.CssClass = Me.LinkCss
        anchorNext.CssClass = Me.LinkCss

    End Sub

#End Region

#Region " Protected Event Handler "

    Protected Sub Anchor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim index As Integer
        ' A missing or non-numeric index leaves 0, so the event then requests the first page. The
        ' sender must be a LinkButton.
        Integer.TryParse(DirectCast(sender, LinkButton).Attributes("nextindex"), index)

        RaiseEvent NavigationChanged(index)
    End Sub

#End Region

#Region " Private Method "

    ''' <summary>
    ''' Call this after each data load so the link state and target indexes match the rows returned.
    ''' </summary>
    Public Sub SetNavigation(ByVal intPageIndex As Integer, ByVal intItemsReturned As Integer)

        ' Previous is available on every page after the first. Next is available only while rows
        ' remain past the current page. With PageSize 10, page index 2 and 35 items, next is
        ' enabled because 35 > 30; on page index 3 it is disabled because 35 is not > 40.
        Me.anchorPrevious.Enabled = (intPageIndex > 0)
        Me.anchorNext.Enabled = (intItemsReturned > ((intPageIndex + 1) * Me.PageSize))

        ' Each link carries the page index it leads to, which Anchor_Click reads back. On the
        ' first page the previous link stores -1, but that link is disabled.
        anchorPrevious.Attributes.Add("nextindex", (intPageIndex - 1).ToString)
        anchorNext.Attributes.Add("nextindex", (intPageIndex + 1).ToString)

        ' This replaces the class set in OnInit, so disabled links get DisabledLinkCss.
        anchorPrevious.CssClass = IIf(anchorPrevious.Enabled, Me.LinkCss, Me.DisabledLinkCss)
        anchorNext.CssClass = IIf(anchorNext.Enabled, Me.LinkCss, Me.DisabledLinkCss)
    End Sub

#End Region

End Class

End Namespace
