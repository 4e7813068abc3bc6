Public Class OptionsTests
    <Fact>
    Public Sub OptionsWithTechnicalCopiesItsRulesAndShowsTheStyle()
        Dim form As RightWriterForm = StartProgram()
        Try
            AnswerDialogs(Sub() form.ToolStripMenuItem2.PerformClick(),
                          Sub(dialog)
                              CType(dialog, PropertyPages).Technical.Checked = True
                              CType(dialog, PropertyPages).OK_Button.PerformClick()
                          End Sub)
            Assert.Equal(IO.File.ReadAllText("Technical.RWCONFIG.DCT"), IO.File.ReadAllText(IO.Path.Combine("Data", "RWCONFIG.DCT")))
            Assert.Equal("Technical", form.AnalysisStyle.Text)
        Finally
            form.Dispose()
            RightWriterDemo.My.MySettings.Default.Reset()
            IO.File.Delete(IO.Path.Combine("Data", "RWCONFIG.DCT"))
        End Try
    End Sub

    <Fact>
    Public Sub AColourChosenForAKindShowsInTheNextReport()
        Dim form As RightWriterForm = StartProgram()
        Try
            AnswerDialogs(Sub() form.ToolStripMenuItem2.PerformClick(),
                          Sub(dialog)
                              ShowColours(CType(dialog, PropertyPages)).SetUsageColor.BackColor = Color.Orange
                              CType(dialog, PropertyPages).OK_Button.PerformClick()
                          End Sub)
            Assert.Matches("<span style=""background-color:Orange;""[^>]*>utilize</span>", Analyze(form, "We utilize the new tools."))
        Finally
            form.Dispose()
            RightWriterDemo.My.MySettings.Default.Reset()
        End Try
    End Sub

    <Fact>
    Public Sub CancelUndoesTheChosenColour()
        Dim form As RightWriterForm = StartProgram()
        Try
            AnswerDialogs(Sub() form.ToolStripMenuItem2.PerformClick(),
                          Sub(dialog)
                              ShowColours(CType(dialog, PropertyPages)).SetUsageColor.BackColor = Color.Orange
                              CType(dialog, PropertyPages).Cancel_Button.PerformClick()
                          End Sub)
            Assert.Equal(Color.LightSkyBlue, RightWriterDemo.My.MySettings.Default.UsageColor)
        Finally
            form.Dispose()
            RightWriterDemo.My.MySettings.Default.Reset()
        End Try
    End Sub

    <Fact>
    Public Sub TheChosenFontShowsInTheReportBodyStyle()
        Dim form As RightWriterForm = StartProgram()
        Try
            AnswerDialogs(Sub() form.SetReportFontToolStripMenuItem.PerformClick(),
                          Sub(dialog)
                              Dim lists As ListBox() = AllControls(dialog).OfType(Of ListBox)().ToArray()
                              lists.First(Function(list) list.Items.Contains("DejaVu Sans")).SelectedItem = "DejaVu Sans"
                              lists.First(Function(list) list.Items.Contains("14")).SelectedItem = "14"
                              AllControls(dialog).OfType(Of Button)().First(Function(button) button.Text = "OK").PerformClick()
                          End Sub)
            Analyze(form, "We utilize the new tools.")
            Assert.StartsWith("font-family:DejaVu Sans; font-size:14pt;", form.RightWriteBrowser.Document.Body.Style)
        Finally
            form.Dispose()
            RightWriterDemo.My.MySettings.Default.Reset()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the dialog's colour tab, as a person does before clicking a colour button.
    ''' </summary>
    Private Shared Function ShowColours(ByVal pages As PropertyPages) As PropertyPages
        pages.TabControl1.SelectedTab = pages.ColorPage
        Application.DoEvents()
        Return pages
    End Function
End Class
