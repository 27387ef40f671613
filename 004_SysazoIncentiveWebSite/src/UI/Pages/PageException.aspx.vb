' Error page that shows details of the exception stored in Session("incentivelasterror") and can
' send them, with the user's feedback, to a remote feedback endpoint. OnInit hides the report
' section when error reporting is switched off and sets the title. OnLoad fills HTML-encoded
' labels with the request URL, exception source, client address, formatted error and HTTP headers.
' FormatErrorMessage builds the error text used both for display and for the report.
Imports System.Net
Imports System.Web
Imports System.Web.UI
Imports Sysazo.Incentive.Configuration
Imports Sysazo.Incentive.Web.Helper

Namespace UI.Pages
Partial Public Class PageException
    Inherits Page

    Protected Overrides Sub OnInit(e As EventArgs)
        MyBase.OnInit(e)

        ' The default "1" keeps the report section visible unless the setting is explicitly "0".
        If Logic.SettingsManager.Get("general.errorreporting", "1") = "0" Then
            divSendTitle.Visible = False
            divSendBody.Visible = False
        End If

        Header.Title = String.Format("Incentive - {0}", Resources.incentive.AnErrorHasOccurredTitle)
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)

        ' With no exception in the session, all detail labels stay empty.
        If Session("incentivelasterror") IsNot Nothing Then
            Dim objException As Exception = Session("incentivelasterror")
            Dim strFormatError As String = FormatErrorMessage(objException)

            With objException
                lblSource.Text = HttpUtility.HtmlEncode(HttpContext.Current.Request.RawUrl)
                lblModule.Text = HttpUtility.HtmlEncode(.Source)
                lblIpAddress.Text = HttpUtility.HtmlEncode(HttpContext.Current.Request.UserHostAddress)
                ' Encoding comes first, so only the inserted <br /> line breaks act as markup.
                lblStackTrace.Text = HttpUtility.HtmlEncode(strFormatError).Replace(vbNewLine, "<br />")
                lblHttpHeaders.Text = HttpUtility.HtmlEncode(HttpContext.Current.Request.ServerVariables("ALL_HTTP")).Replace(vbNewLine, "<br />")
            End With
        End If
    End Sub

    ''' <summary>
    ''' Lists the messages of up to two levels of inner exceptions, then the base exception's
    ''' message and stack trace. GetBaseException returns the exception itself when it has no inner
    ''' one, so the final section is always written. For example, A wrapping B wrapping C lists B
    ''' and C, then C again with its stack.
    ''' </summary>
    Private Function FormatErrorMessage(ByVal objException As Exception) As String
        Dim sbReturn As New Text.StringBuilder

        If objException.InnerException IsNot Nothing Then
            sbReturn.AppendFormat("Inner Exception: {0}", objException.InnerException.Message & vbNewLine & vbNewLine)
            If objException.InnerException.InnerException IsNot Nothing Then
                sbReturn.AppendFormat("Inner Exception: {0}", objException.InnerException.InnerException.Message & vbNewLine & vbNewLine)
            End If
        End If

        If objException.GetBaseException() IsNot Nothing Then
            sbReturn.AppendFormat("InnerException: {0}", objException.GetBaseException.Message & vbNewLine & vbNewLine)
            sbReturn.AppendFormat("Strack trace: {0}", objException.GetBaseException.StackTrace & vbNewLine)
        End If

        Return sbReturn.ToString
    End Function

    Private Sub btnSendReport_Click(sender As Object, e As EventArgs) Handles btnSendReport.Click
        Using objWebClient As New WebClient

            If Session("incentivelasterror") IsNot Nothing Then
                Dim strParameters As String
                ' Every value is URL-encoded for the form post. A missing referrer becomes an
                ' empty string.
                strParameters = String.Format("feedbackurl={0}&feedbackkey=error&feedback={1}&errormessage={2}", System.Web.HttpUtility.UrlEncode(Convert.ToString(Request.UrlReferrer)), System.Web.HttpUtility.UrlEncode(txtFeedback.Text), System.Web.HttpUtility.UrlEncode(FormatErrorMessage(Session("incentivelasterror"))))

                objWebClient.Headers.Add("Content-Type", "application/x-www-form-urlencoded")

                Try
                    objWebClient.UploadString("http://license.example/IncentiveFeedback.aspx", strParameters)
                Catch ex As Exception
                    ' Single quotes are escaped so the error text cannot end the JavaScript string
                    ' early. The handler then leaves without the success alert.
                    Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "incentive_displaymessage", String.Format("alert('{0}');", CStr(String.Format(Resources.incentive.ProvideFeedbackError, ex.Message)).Replace("'", "\'")), True)
                    Exit Sub
                End Try

                Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "incentive_displaymessage", String.Format("alert('{0}');", Resources.incentive.ErrorReportSent), True)

            End If
        End Using
    End Sub


End Class
End Namespace
