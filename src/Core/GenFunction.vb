Namespace Cylaza.Mediware.CAS.Core

    Public Class GenFunction

        ' Appends the entry and its exception to the site's log file, App_Data/ErrorLog.txt.
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal userCode As String, ByVal pageName As String)
            ' The folder sits under the site's root folder on disk.
            Dim folder As String = Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data")
            ' This does nothing when App_Data already exists, so the first entry also works on a
            ' site that lacks the folder.
            Directory.CreateDirectory(folder)
            ' ex must not be Nothing, since its full text is written below the stamped line.
            File.AppendAllText(Path.Combine(folder, "ErrorLog.txt"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & " " & userCode & " " & pageName & Environment.NewLine & ex.ToString() & Environment.NewLine)
        End Sub

    End Class

End Namespace
