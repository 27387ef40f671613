Imports System.Web.UI

Namespace UI.Controls
  ''' <summary>
  ''' Panel that always renders as a span. It adds a fieldset and legend when GroupingText is set.
  ''' </summary>
  Public Class Panel
    Inherits System.Web.UI.WebControls.Panel

    ''' <summary>
    ''' Replaces the base begin tag, so the base's own GroupingText handling is bypassed.
    ''' </summary>
    Public Overrides Sub RenderBeginTag(ByVal writer As System.Web.UI.HtmlTextWriter)
      ' remove the built-in
      ' handling of GroupingText
      AddAttributesToRender(writer)

      Dim key As String

      ' all browsers but IE5 emit a DIV but we always want a SPAN here
      Dim tag As HtmlTextWriterTag = HtmlTextWriterTag.Span
      If tag <> HtmlTextWriterTag.Unknown Then
        writer.RenderBeginTag(tag)
      Else
        writer.RenderBeginTag(TagName)
      End If

      ' render a FIELDSET for all browsers except IE5 (Win & Mac)
      key = GroupingText
      ' Writers of type Html32TextWriter get no fieldset. Only the legend is closed here.
      If key.Length <> 0 AndAlso Not (TypeOf (writer) Is Html32TextWriter) Then
        writer.RenderBeginTag(HtmlTextWriterTag.Fieldset)
        writer.RenderBeginTag(HtmlTextWriterTag.Legend)
        writer.Write(key)
        writer.RenderEndTag()   ' LEGEND
      End If

      ' the RenderEndTag override
      ' normally does the closing
      ' table tags but GroupingText
      ' is not output for us
    End Sub


  End Class
End Namespace
