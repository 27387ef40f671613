' Container for action buttons that registers their keyboard shortcuts and lays them out as one
' list. OnLoad scans the direct child controls for IShortcut and adds a single script block to the
' page header. That block calls shortcut.add once per child with a key. Render writes only the
' visible Button, LinkButton and HtmlAnchor children as list items and puts an "or" label and
' commas between them.
Imports System.Web.UI
Imports Sysazo.Incentive.Web.Site.UI.Interfaces

Namespace UI.Controls
    <ParseChildren(False)> _
    Public Class ButtonContainer
        Inherits UserControlBase

#Region "Constructor"

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " Protected Overides "

        ''' <summary>
        ''' Only direct children are scanned, so buttons nested inside other controls get no
        ''' shortcut; Page.Header must exist for the script block to be added.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            Dim strbld As New Text.StringBuilder
            Dim objShortcut As IShortcut
            For Each objControl As Control In Controls
                If TypeOf objControl Is IShortcut Then
                    objShortcut = objControl
                    If Not String.IsNullOrEmpty(objShortcut.GetShortCutKey(False)) Then
                        ' Example: a child with key "S" and the default script adds
                        ' shortcut.add("<prefix>S",function() {document.location.href='...';});
                        ' the doubled braces in the format string produce literal braces.
                        strbld.AppendFormat("shortcut.add(""{0}"",function() {{{1}}});{2}", objShortcut.GetShortCutKey(True), objShortcut.ShortcutScript, ControlChars.NewLine)
                    End If
                End If
            Next

            ' No script tag is written when no child has a shortcut key.
            If strbld.Length > 0 Then
                Page.Header.Controls.Add(New LiteralControl(String.Format("{0}<script type=""text/javascript"">{1}</script>{0}", ControlChars.NewLine, strbld.ToString)))
            End If
        End Sub

        ''' <summary>
        ''' Children of other types, including literals and spacers, are never rendered; the list
        ''' markup replaces the container's own tag.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            Dim i As Integer = 0
            writer.Write("<ul class=""buttoncontainer"">")
            For Each objControl As Control In Controls
                If objControl.Visible Then
                    ' skip literal and spacer controls
                    If TypeOf objControl Is UI.Controls.Button OrElse TypeOf objControl Is System.Web.UI.WebControls.LinkButton OrElse TypeOf objControl Is System.Web.UI.HtmlControls.HtmlAnchor Then
                        i += 1
                        ' Worked case for three visible buttons A, B, C: A renders alone, B gets
                        ' the "or" label before it and C a comma, so the order is A, or, B, comma,
                        ' C.
                        If i = 2 Then
                            writer.Write("<li class=""orlabel"">{0}</li>", Resources.incentive.OrLabel)
                        ElseIf i > 2 Then
                            writer.Write("<li class=""commalabel"">,</li>")
                        End If
                        writer.Write("<li>")
                        objControl.RenderControl(writer)
                        writer.Write("</li>")
                    End If
                End If
            Next
            writer.Write("</ul>")
        End Sub

#End Region

    End Class
End Namespace
