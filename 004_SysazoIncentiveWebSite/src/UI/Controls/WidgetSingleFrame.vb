Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model

Namespace UI.Controls

    ''' <summary>
    ''' The widget frame of a content page: the first tab of the current content in one column,
    ''' hidden when the content has none; only users who may update the content move widgets.
    ''' </summary>
    Public Class WidgetSingleFrame
        Inherits WidgetFrame

        Public Sub New()
            PageName = "page"
        End Sub

        Protected Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return CurrentContent Is Nothing OrElse Not ContentManager.HasAccess(CurrentContent.ID, AccessMask.Write)
            End Get
        End Property

        Protected Overrides Function GetTab() As WidgetTab
            If CurrentContent Is Nothing Then Return Nothing
            Dim colTabs As IList(Of WidgetTab) = WidgetManager.GetTabsByContent(PageName, CurrentContent.ID)
            If colTabs.Count > 0 Then Return colTabs(0)
            Return Nothing
        End Function

        Protected Overrides Function GetColumns(ByVal Tab As WidgetTab) As Integer
            Return 1
        End Function

    End Class
End Namespace
