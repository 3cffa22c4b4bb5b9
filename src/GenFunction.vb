Imports System.Globalization
Imports System.IO
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI

Namespace Cylaza.Mediware.CAS.Domain
    Public Class GenFunction

        ''' <summary>Sends the browser to the sign-in page when no user is signed in.</summary>
        Public Sub CheckSession()
            If HttpContext.Current.Session("UserName") Is Nothing Then
                HttpContext.Current.Response.Redirect(FormsAuthentication.LoginUrl & "?ReturnUrl=" & HttpUtility.UrlEncode(HttpContext.Current.Request.RawUrl), True)
            End If
        End Sub

        ''' <summary>Runs the script in the browser after a full load or a partial postback; the script is its own key.
        ''' Callers pass False for the ShowError warnings, which must run all the same.
        ''' Each script ends with ";": Mono joins a full postback's startup scripts into one block.</summary>
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal flag As Boolean)
            ScriptManager.RegisterStartupScript(page, page.GetType(), script, script & ";", True)
        End Sub

        Public Function ConvertToDate(ByVal text As String, ByRef result As Date, ByVal format As String) As Boolean
            Return Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, result)
        End Function

        ''' <summary>Appends a line to App_Data/PatientAuditLog.log of the site; every caller passes "" for s1 and s2.</summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal s1 As String, ByVal s2 As String)
            Dim folder As String = Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data")
            Directory.CreateDirectory(folder)
            Dim line As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & " " & message
            If ex IsNot Nothing Then line &= " [" & ex.GetType().FullName & "]" & Environment.NewLine & ex.StackTrace
            File.AppendAllText(Path.Combine(folder, "PatientAuditLog.log"), line & Environment.NewLine)
        End Sub

    End Class
End Namespace
