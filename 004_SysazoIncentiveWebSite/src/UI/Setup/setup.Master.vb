' Master page for the setup wizard. Once an "initialized" setting exists, it sends every visitor
' to the site root, which locks setup after completion. Otherwise it highlights the current step
' by appending " selected" to that element's class. Content pages set StepName during their init,
' so it is ready before this load runs.
Imports System.Web.Configuration

Namespace UI.Setup
    Public Class setup
		Inherits MasterPageBase

        Private _step As String

        Public Property StepName As String
            Get
                Return _step
            End Get
            Set(ByVal value As String)
                _step = value
            End Set
        End Property

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)

            If Logic.SettingsManager.Get("initialized") IsNot Nothing Then
                Response.Redirect("~/")
            End If

            If StepName = "summary" Then
                summary.Attributes("class") &= " selected"
            ElseIf StepName = "authentication" Then
                authentication.Attributes("class") &= " selected"
            ElseIf StepName = "license" Then
                license.Attributes("class") &= " selected"
            Else
                introduction.Attributes("class") &= " selected"
            End If
        End Sub
    End Class
End Namespace
