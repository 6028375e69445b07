' Configures logging at startup, then upgrades user settings and deletes per-user config folders
' beside the current one. Unhandled exceptions are logged as critical; only exact TimeoutException
' instances are also shown to the user.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Configuration

Namespace My
Partial Class MyApplication
                       
    Private Sub MyApplication_Startup( _
        ByVal sender As Object, _
        ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) _
        Handles Me.Startup
        My.Application.Log.DefaultFileLogWriter.TraceOutputOptions = (TraceOptions.ProcessId Or TraceOptions.DateTime)
        My.Application.Log.WriteEntry("Application Start")
        Call UpdateConfig()
    End Sub

    Private Sub MyApplication_UnhandledException( _
        ByVal sender As Object, _
        ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) _
        Handles Me.UnhandledException

        Call Common.LogWriteExc(e.Exception, System.Diagnostics.TraceEventType.Critical)
        ' Type equality, not TypeOf, so subclasses of TimeoutException are logged but not shown.
        If (e.Exception.GetType().Equals(GetType(System.TimeoutException))) Then
            Call MessageBox.Show(e.Exception.Message, My.Resources.ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End If
    End Sub
    Private Shared Sub UpdateConfig()
        Dim config As Configuration = _
            ConfigurationManager.OpenExeConfiguration( _
                ConfigurationUserLevel.PerUserRoamingAndLocal)
        Dim exeConfigDir As String = System.IO.Path.GetDirectoryName(config.FilePath)
        Dim exeConfigDirName As String = System.IO.Path.GetFileName(exeConfigDir)
        ' Its parent holds sibling folders; the loop keeps only the current one, matched by name.
        Dim parentDir As System.IO.DirectoryInfo = System.IO.Directory.GetParent(exeConfigDir)
        ' Upgrade must run before the deletion so earlier saved settings are copied forward while
        ' their folders still exist.
        My.Settings.Upgrade()
        If System.IO.Directory.Exists(parentDir.FullName) Then
            Dim targetDir() = parentDir.GetDirectories().Where(Function(subdir) subdir.Name <> exeConfigDirName).ToArray()
            For Each subdir As System.IO.DirectoryInfo In targetDir
                Try
                    ' Recursive delete; failures are swallowed so one locked folder neither stops
                    ' startup nor skips the rest.
                    subdir.Delete(True)
                Catch ex As Exception

                End Try
            Next
        End If

    End Sub

End Class
End Namespace
