Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Net.Mail
Imports System.Web
Imports System.Web.UI

''' <summary>Functions shared by the pages: session check, startup scripts, dates, log file and mail.</summary>
Public Class GenFunction

    ''' <summary>Sends a visitor who is not signed in to the sign-in page.</summary>
    Public Sub CheckSession()
        Dim context As HttpContext = HttpContext.Current
        If context.Session Is Nothing OrElse Len(context.Session("UserCode")) <= 0 Then
            context.Response.Redirect("~/Login.aspx")
        End If
    End Sub

    ''' <summary>Runs the script in the browser after a full or an UpdatePanel post-back; every call keeps its own key.</summary>
    Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal addScriptTags As Boolean)
        ScriptManager.RegisterStartupScript(page, page.GetType(), "RunScript" & Guid.NewGuid().ToString("N"), script, addScriptTags)
    End Sub

    Public Function ConvertToDate(ByVal text As String, ByRef value As Date, ByVal format As String) As Boolean
        Return Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, value)
    End Function

    Public Function GetDateString(ByVal value As Object, ByVal format As String) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return CDate(value).ToString(format, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Appends the message and the exception to the log file named by the LogFile setting.</summary>
    Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal formName As String, ByVal userCode As String)
        Try
            Dim path As String = ConfigurationManager.AppSettings("LogFile")
            If path.StartsWith("~") Then path = HttpContext.Current.Server.MapPath(path)
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path))
            File.AppendAllText(path, Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & " " & formName & " " & userCode & " " & message & Environment.NewLine & If(ex Is Nothing, "", ex.ToString() & Environment.NewLine))
        Catch
        End Try
    End Sub

    ''' <summary>Sends an HTML mail through the SMTP server of the settings; False when it can't be sent.</summary>
    Public Function SendMail(ByVal toAddress As String, ByVal subject As String, ByVal htmlBody As String, ByVal ccAddress As String, ByVal bccAddress As String) As Boolean
        Try
            Using msg As New MailMessage(ConfigurationManager.AppSettings("MailFrom"), toAddress, subject, htmlBody)
                msg.IsBodyHtml = True
                msg.BodyEncoding = Text.Encoding.UTF8
                If ccAddress.Trim.Length > 0 Then msg.CC.Add(ccAddress)
                If bccAddress.Trim.Length > 0 Then msg.Bcc.Add(bccAddress)
                Dim client As New SmtpClient(ConfigurationManager.AppSettings("SmtpHost"), CInt(ConfigurationManager.AppSettings("SmtpPort")))
                client.Send(msg)
            End Using
            Return True
        Catch ex As Exception
            AddToLogFile("Method : SendMail , Exception: " + ex.Message, ex, "", "")
            Return False
        End Try
    End Function
End Class
