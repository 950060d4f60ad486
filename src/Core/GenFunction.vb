Imports System.IO
Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Functions the pages share: client scripts and the error log.
    ''' </summary>
    Public Class GenFunction
        ''' <summary>
        ''' Registers a script block for the page. Each call gets its own key, so several scripts
        ''' registered in one request are all sent.
        ''' </summary>
        Public Sub RunScript(ByVal page As Page, ByVal Script As String, Optional addScriptTag As Boolean = False)
            If (addScriptTag) Then
                Script = "$(document).ready(function() {   " & Script & "});"
            End If
            ScriptManager.RegisterClientScriptBlock(page, page.GetType(), Guid.NewGuid().ToString(), Script, True)
        End Sub

        ''' <summary>
        ''' Appends a dated entry with the message and the exception to the log file that the
        ''' LogFilePath setting names (relative to the site's root). The last two arguments are
        ''' part of the callers' signature; the pages pass empty strings.
        ''' </summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal userCode As String, ByVal pageName As String)
            Dim logPath As String = Path.Combine(HttpRuntime.AppDomainAppPath, ConfigurationManager.AppSettings("LogFilePath"))
            File.AppendAllText(logPath, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & Environment.NewLine & ex.ToString() & Environment.NewLine)
        End Sub
    End Class
End Namespace
