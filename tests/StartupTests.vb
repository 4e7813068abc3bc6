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
            RightWriterDemo.My.MySettings.Default.Reload()
        End Try
    End Sub
End Class
