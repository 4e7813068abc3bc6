' Application event handlers manage a working copy of an installation file over one run. Outside
' demo mode, Startup cancels launch when right.dat is missing and otherwise copies it into the
' Data folder, and Shutdown then tries to delete every file in that folder. Unhandled exceptions
' are reported in a message box without ending the application.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
            If Not My.Settings.DemoVersion Then
                ' The relative path resolves against the current directory, and only top-level
                ' files are listed.
                For Each foundFile As String In My.Computer.FileSystem.GetFiles(".\Data")
                    ' A locked or protected file is skipped so the remaining files still get
                    ' deleted.
                    Try
                        If My.Computer.FileSystem.FileExists(foundFile) Then
                            My.Computer.FileSystem.DeleteFile(foundFile)
                        End If
                    Catch ex As UnauthorizedAccessException
                    Catch ex As System.IO.IOException
                    End Try
                Next
            End If
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' The application ends only after the last open form closes, not when the main form
            ' closes.
            My.Application.ShutdownStyle = Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterAllFormsClose
            If My.Settings.DemoVersion Then
            Else
                If Not My.Computer.FileSystem.FileExists("right.dat") Then
                    MessageBox.Show("Installation files not found!" & vbCrLf & "Please re-install RightWriter 5.0" & vbCrLf & "RightWriter will now exit!", "RightWriter", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0)
                    e.Cancel = True
                Else
                    ' Overwrite is true, so a copy left from an earlier run is replaced rather
                    ' than raising an error.
                    My.Computer.FileSystem.CopyFile("right.dat", ".\Data\right.exe", True)
                End If
            End If
        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            If e.Exception IsNot Nothing Then
                ' The caption falls back to a fixed title when no main form exists yet.
                MessageBox.Show("RightWriter 5.1 has experienced an unhandled exception:" & vbCrLf & e.Exception.Message & vbCrLf & e.Exception.StackTrace, If(My.Application.ApplicationContext.MainForm Is Nothing, "RightWriter", My.Application.ApplicationContext.MainForm.Text))
                e.ExitApplication = False
            End If
        End Sub

    End Class
End Namespace
