' Stand-in for the maker's error-report library, which is not to be had here: each report becomes
' one line (time, product, version, text, the exception's message) in error_report.log in the
' user's local application-data folder, then the caller goes on to its own message.
Public Class errors
    Public Shared Sub handle_error(ByVal ex As Exception, ByVal product As String, ByVal version As String, ByVal text As String)
        Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create)
        IO.File.AppendAllText(IO.Path.Combine(folder, "error_report.log"), String.Join(vbTab, Now.ToString("s"), product, version, text, ex.Message) & vbNewLine)
    End Sub
End Class
