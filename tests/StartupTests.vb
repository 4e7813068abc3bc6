''' <summary>
''' Checks program startup in two ways: the main window's style label follows the saved settings,
''' and an exception raised before the main window appears is reported in a message box. The second
''' test breaks startup by putting a directory where Data\right.exe should be, then reads and closes
''' the box that appears.
''' </summary>
Public Class StartupTests
    <Fact>
    Public Sub StartupOpensTheMainWindowWithTheStyleOfTheSettings()
        RightWriterDemo.My.MySettings.Default.GeneralStyleChecked = False
        RightWriterDemo.My.MySettings.Default.FictionIsChecked = True
        Dim form As RightWriterForm = StartProgram()
        Try
            Assert.Equal("Fiction", form.AnalysisStyle.Text)
            Assert.True(IO.File.Exists(IO.Path.Combine(Application.StartupPath, "Data", "right.exe")))
        Finally
            form.Dispose()
            ' Reload rereads the saved settings, discarding the in-memory Fiction choice.
            RightWriterDemo.My.MySettings.Default.Reload()
        End Try
    End Sub

    <Fact>
    Public Sub AnErrorBeforeTheMainWindowIsShownInAMessage()
        IO.Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        Dim engine As String = IO.Path.Combine("Data", "right.exe")
        IO.File.Delete(engine)
        ' With a directory in place of the engine file, starting the application throws.
        IO.Directory.CreateDirectory(engine)
        Dim watcher As Timer = WatchDialogs()
        Dim message As String = Nothing
        Try
            AnswerDialogs(Sub() Call New RightWriterDemo.My.MyApplication().Run(New String() {}),
                          Sub(box)
                              message = DialogText(box)
                              box.Close()
                          End Sub)
            Assert.StartsWith("RightWriter 5.1 has experienced an unhandled exception:", message)
            Assert.Contains("right.exe", message)
        Finally
            watcher.Dispose()
            IO.Directory.Delete(engine)
        End Try
    End Sub
End Class
