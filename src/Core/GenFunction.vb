Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Web
Imports System.Web.UI

Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>Helpers that every page of the program shares.</summary>
    Public Class GenFunction

        ''' <summary>Sends a visitor with no session to the sign-in, which returns to this page.</summary>
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserCode") Is Nothing Then
                context.Response.Redirect(ConfigurationManager.AppSettings("LoginUrl") & "?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub

        ''' <summary>Puts a script into the page through its ScriptManager, so that it also runs after an UpdatePanel postback;
        ''' onReady waits for the page to be ready.</summary>
        Public Sub RunScript(ByVal page As Page, ByVal script As String, Optional ByVal onReady As Boolean = True)
            If onReady Then script = "$(function () { " & script & " });"
            ScriptManager.RegisterStartupScript(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
        End Sub

        ''' <summary>Reads a date written in the given format, or else in the culture's own; False when it is no date.</summary>
        Public Function ConvertToDate(ByVal text As String, ByRef result As DateTime, ByVal format As String) As Boolean
            Return DateTime.TryParseExact(text, format, CultureInfo.CurrentCulture, DateTimeStyles.None, result) OrElse
                DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, result)
        End Function

        ''' <summary>Appends a message and its exception to the log file that Web.config names.</summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception)
            Dim path As String = HttpContext.Current.Server.MapPath(ConfigurationManager.AppSettings("LogFile"))
            File.AppendAllText(path, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & Environment.NewLine & ex.ToString() & Environment.NewLine)
        End Sub

        Public Function GetClientIPAddress() As String
            Return HttpContext.Current.Request.UserHostAddress
        End Function

    End Class

End Namespace
