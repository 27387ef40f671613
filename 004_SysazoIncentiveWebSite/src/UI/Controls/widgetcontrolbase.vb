' Site base for widgets that stores each widget's identity, position flags and settings in
' ViewState so they survive postbacks. RaiseWidgetEvent raises WidgetEvent with the given action
' and this widget's ID, so a host handling several widgets can tell the sender apart.
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Web.Site.Helper

Namespace UI.Controls
    Public Class WidgetControlBase
        Inherits Web.UI.Base.WidgetControlBase

#Region "Constructor"

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " Events "

        ''' <summary>
        ''' Listeners receive the action text together with the ID of the widget that raised it.
        ''' </summary>
        Public Event WidgetEvent(ByVal Action As String, ByVal WidgetID As String)

        Public Sub RaiseWidgetEvent(ByVal Action As String)
            ' WidgetID is read from ViewState at raise time, so it must be assigned before the
            ' event fires for listeners to get a usable ID.
            RaiseEvent WidgetEvent(Action, WidgetID)
        End Sub

#End Region

#Region " Properties "

        Public Property WidgetID() As String
            Get
                Return ViewStateHelper.GetString(ViewState, "widgetid")
            End Get
            Set(ByVal value As String)
                ViewState("widgetid") = value
            End Set
        End Property

        Public Property WidgetConfiguration() As AttributeDictionary
            Get
                ' The getter stores an empty dictionary on first read and returns the object held
                ' in ViewState, so entries added through the returned dictionary are kept with the
                ' widget's state.
                If ViewState("WidgetConfiguration") Is Nothing Then ViewState("WidgetConfiguration") = New AttributeDictionary()
                Return DirectCast(ViewState("WidgetConfiguration"), AttributeDictionary)
            End Get
            Set(ByVal value As AttributeDictionary)
                ViewState("WidgetConfiguration") = value
            End Set
        End Property

        Public Property MenuContainerID() As String
            Get
                Return ViewStateHelper.GetString(ViewState, "menucontainerid")
            End Get
            Set(ByVal value As String)
                ViewState("menucontainerid") = value
            End Set
        End Property

        Public Property IsLast() As Boolean
            Get
                ' Position and read-only flags default to false when they were never set.
                Return ViewStateHelper.GetBoolean(ViewState, "islast", False)
            End Get
            Set(ByVal value As Boolean)
                ViewState("islast") = value
            End Set
        End Property

        Public Property IsFirst() As Boolean
            Get
                Return ViewStateHelper.GetBoolean(ViewState, "isfirst", False)
            End Get
            Set(ByVal value As Boolean)
                ViewState("isfirst") = value
            End Set
        End Property

        Public Property IsReadOnly() As Boolean
            Get
                Return ViewStateHelper.GetBoolean(ViewState, "isreadonly", False)
            End Get
            Set(ByVal value As Boolean)
                ViewState("isreadonly") = value
            End Set
        End Property

#End Region

    End Class

End Namespace
