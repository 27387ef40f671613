Imports System.Text.RegularExpressions
Imports Sysazo.Incentive.Extensions

Namespace Helper
    Public Class StringHelper

        Private Shared ReadOnly m_objUrlRegex As New Regex("(?<![""'=>])\b((?:https?://|www\.)[^\s<>""']+)", RegexOptions.IgnoreCase)

        ''' <summary>
        ''' Turns plain web addresses (http://, https:// or www.) in a text into links; addresses
        ''' already inside a tag attribute are left alone.
        ''' </summary>
        Public Shared Function ConvertUrlsToLinks(ByVal Text As String) As String
            If String.IsNullOrEmpty(Text) Then Return Text

            Return m_objUrlRegex.Replace(Text, Function(m As Match)
                                                   Dim strUrl As String = m.Value
                                                   If Not strUrl.ToLower.StartsWith("http") Then strUrl = "http://" & strUrl
                                                   Return String.Format("<a href=""{0}"">{1}</a>", strUrl, m.Value)
                                               End Function)
        End Function

        ''' <summary>
        ''' Returns about Length characters of the text (tags stripped), starting at the sentence
        ''' that holds the first search term found; the start of the text when no term is found.
        ''' </summary>
        Public Shared Function GetMatchingText(ByVal Text As String, ByVal Length As Integer, ByVal Terms As IList(Of String)) As String
            If String.IsNullOrEmpty(Text) Then Return ""

            Dim strText As String = Text.StripTags()
            Dim intStart As Integer = -1

            If Terms IsNot Nothing Then
                For Each strTerm As String In Terms
                    If String.IsNullOrEmpty(strTerm) Then Continue For
                    Dim intPos As Integer = strText.IndexOf(strTerm, StringComparison.OrdinalIgnoreCase)
                    If intPos <> -1 AndAlso (intStart = -1 OrElse intPos < intStart) Then intStart = intPos
                Next
            End If

            If intStart > 0 Then
                ' Start after the end of the sentence before the term, at most 50 characters back.
                Dim intFrom As Integer = Math.Max(0, intStart - 50)
                Dim intDot As Integer = strText.LastIndexOfAny(".!?".ToCharArray(), intStart - 1, intStart - intFrom)
                intStart = If(intDot = -1, intFrom, intDot + 1)
            Else
                intStart = 0
            End If

            strText = strText.Substring(intStart).TrimStart()
            Return strText.Ellipsis(Length)
        End Function

        ''' <summary>
        ''' Marks every occurrence of the search terms in the text with &lt;b&gt;, keeping the text's case.
        ''' </summary>
        Public Shared Function Emphasize(ByVal Text As String, ByVal Terms As IList(Of String)) As String
            If String.IsNullOrEmpty(Text) OrElse Terms Is Nothing Then Return Text

            Dim colTerms As New List(Of String)
            For Each strTerm As String In Terms
                If Not String.IsNullOrEmpty(strTerm) Then colTerms.Add(Regex.Escape(strTerm))
            Next
            If colTerms.Count = 0 Then Return Text

            Return Regex.Replace(Text, String.Format("({0})", String.Join("|", colTerms.ToArray())), "<b>$1</b>", RegexOptions.IgnoreCase)
        End Function

    End Class
End Namespace
