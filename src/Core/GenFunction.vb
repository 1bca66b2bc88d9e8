Imports System.Configuration
Imports System.IO
Imports System.Web
Imports System.Web.UI

Namespace Cylaza.Sysatro.CAS.Core

    Public Class GenFunction

        ' Sends a browser that has not signed in to the sign-in page.
        Public Sub CheckSession()
            If HttpContext.Current.Session("UserCode") Is Nothing Then
                HttpContext.Current.Response.Redirect(ConfigurationManager.AppSettings("SignInUrl"), True)
            End If
        End Sub

        ' Runs the script in the browser after a full or a partial postback; the same script is run once.
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal addScriptTag As Boolean)
            ScriptManager.RegisterStartupScript(page, page.GetType(), script, script, addScriptTag)
        End Sub

        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal s1 As String, ByVal s2 As String)
            Dim path As String = HttpContext.Current.Server.MapPath(ConfigurationManager.AppSettings("LogFile"))
            File.AppendAllText(path, String.Join(" ", Now.ToString("yyyy-MM-dd HH:mm:ss"), message, ex, s1, s2) & Environment.NewLine)
        End Sub

    End Class

End Namespace
