' Wraps a widget's editing controls: markup nested inside it becomes child controls, rendered in a
' "we" div and followed by a "wb" div that holds a Save button and a Cancel link built in OnInit.
' Save raises the Save event and then stores the parent widget's configuration through the widget
' manager. Cancel only toggles the "we" block on the client.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Web.UI

Namespace UI.Controls

    ''' <summary>
    ''' ParseChildren(False) turns nested markup into child controls instead of properties, and
    ''' Render outputs those children.
    ''' </summary>
    <ParseChildren(False)> _
    Public Class WidgetEditZone
        Inherits UserControlBase

#Region "Declarations"

        Public Event Save()
        Public WithEvents m_btnSave As Button
        Private m_ctlButtonContainer As ButtonContainer
        Private m_btnCancel As Anchor

#End Region

#Region "Protected Methods"

        ''' <summary>
        ''' All child controls must be created here
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)

            m_ctlButtonContainer = New ButtonContainer()
            m_ctlButtonContainer.ID = "ctlButtonContainer"

            m_btnSave = New Button()
            With m_btnSave
                .ID = "btnSave"
                .Text = Resources.incentive.Save
                AddHandler .Click, AddressOf btnSave_Click
            End With

            m_btnCancel = New Anchor()
            With m_btnCancel
                .ID = "btnCancel"
                .HRef = "#"
                .InnerHtml = Resources.incentive.Cancel
            End With

            Me.Controls.Add(m_ctlButtonContainer)

            m_ctlButtonContainer.Controls.Add(m_btnSave)
            m_ctlButtonContainer.Controls.Add(m_btnCancel)

            ' Set after both controls are added so ClientID reflects the full naming-container
            ' path. The script shows or hides the enclosing "we" div and returns false so the "#"
            ' link does not navigate.
            m_btnCancel.Attributes("onclick") = String.Format("$('#{0}').parents('.we').toggle();return false;", m_btnCancel.ClientID)

        End Sub

        ''' <summary>
        ''' Render control
        ''' </summary>
        ''' <param name="writer">The ASPNET HtmlTextWriter</param>
        ''' <remarks></remarks>
        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            writer.WriteLine("<div class=""we"">")

            For Each ctl As Control In Me.Controls
                ' Literal and other ID-less children have an ID of Nothing, which VB compares as
                ' "", so they are still rendered; only the button container is held back for the
                ' "wb" div.
                If ctl.ID <> m_ctlButtonContainer.ID Then
                    ctl.RenderControl(writer)
                End If
            Next

            writer.WriteLine("<div class=""wb"">")

            m_ctlButtonContainer.RenderControl(writer)

            writer.WriteLine("</div>")
            writer.WriteLine("</div>")

        End Sub

#End Region

#Region "Events"

        Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Raised first so Save handlers can update the parent's WidgetConfiguration before it
            ' is read below.
            RaiseEvent Save()

            ' The zone must sit directly inside a WidgetControlBase; any other parent makes this
            ' cast throw.
            Dim ctlWidgetControlBase As Base.WidgetControlBase = (CType(Me.Parent, Base.WidgetControlBase))

            Dim intWidgetID As Integer
            ' A non-numeric WidgetID leaves intWidgetID at 0.
            Int32.TryParse(ctlWidgetControlBase.WidgetID, intWidgetID)

            Dim objWidget As Model.Widget = Logic.WidgetManager.GetWidget(intWidgetID)

            If objWidget IsNot Nothing Then
                objWidget.Configuration = ctlWidgetControlBase.WidgetConfiguration
                Sysazo.Incentive.Logic.WidgetManager.Update(objWidget)
            End If
        End Sub

#End Region

    End Class

End Namespace
