''' <summary>
''' Drives the main window through Tools &gt; Options and the report-font dialog, then checks what
''' each choice changes: the file copied into Data, the style label, the colour and font in the next
''' HTML report, and the saved settings. Each test clicks menu items and buttons as a user would. In
''' Finally, each test disposes the form and resets the settings so no choice leaks into later
''' tests. ChooseOptions holds the shared dialog steps, and the lambda passed to it decides how the
''' dialog closes.
''' </summary>
Public Class OptionsTests
    <Fact>
    Public Sub OptionsWithTechnicalCopiesItsRulesAndShowsTheStyle()
        Dim form As RightWriterForm = StartProgram()
        Try
            ChooseOptions(form, Sub(pages)
                                    pages.Technical.Checked = True
                                    pages.OK_Button.PerformClick()
                                End Sub)
            ' Choosing Technical must copy Technical.RWCONFIG.DCT unchanged, compared as text,
            ' into Data\RWCONFIG.DCT.
            Assert.Equal(IO.File.ReadAllText("Technical.RWCONFIG.DCT"), IO.File.ReadAllText(IO.Path.Combine("Data", "RWCONFIG.DCT")))
            Assert.Equal("Technical", form.AnalysisStyle.Text)
        Finally
            form.Dispose()
            RightWriterDemo.My.MySettings.Default.Reset()
            ' Removing the copy means a later test starts without the Technical rule file.
            IO.File.Delete(IO.Path.Combine("Data", "RWCONFIG.DCT"))
        End Try
    End Sub

    <Fact>
    Public Sub AColourChosenForAKindShowsInTheNextReport()
        Dim form As RightWriterForm = StartProgram()
        Try
            ChooseOptions(form, Sub(pages) pages.OK_Button.PerformClick(), Color.Orange)
            ' The pattern needs the flagged word inside a span whose style begins with the Orange
            ' background; [^>]* lets other attributes follow.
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
            ChooseOptions(form, Sub(pages) pages.Cancel_Button.PerformClick(), Color.Orange)
            ' Cancel must leave the saved UsageColor at LightSkyBlue even though the Usage button
            ' was set to Orange.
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
                              ' The font dialog's lists are told apart by their items: the one
                              ' holding DejaVu Sans is the face list, and the one holding 14 is
                              ' the size list.
                              lists.First(Function(list) list.Items.Contains("DejaVu Sans")).SelectedItem = "DejaVu Sans"
                              lists.First(Function(list) list.Items.Contains("14")).SelectedItem = "14"
                              AllControls(dialog).OfType(Of Button)().First(Function(button) button.Text = "OK").PerformClick()
                          End Sub)
            Analyze(form, "We utilize the new tools.")
            ' The chosen face and size are expected in the body's inline style after the next
            ' analysis.
            Assert.Contains("style=""font-family:DejaVu Sans; font-size:14pt;", form.RightWriteBrowser.Document.Body.OuterHtml)
        Finally
            form.Dispose()
            RightWriterDemo.My.MySettings.Default.Reset()
        End Try
    End Sub

    ''' <summary>
    ''' Opens Tools > Options; with a usage colour, opens the colour tab first, as a person does,
    ''' and sets the Usage button's colour as its colour dialog does; then closes it.
    ''' </summary>
    Private Shared Sub ChooseOptions(ByVal form As RightWriterForm, ByVal close As Action(Of PropertyPages), Optional ByVal usage As Color = Nothing)
        AnswerDialogs(Sub() form.OptionsToolStripMenuItem.PerformClick(),
                      Sub(dialog)
                          Dim pages As PropertyPages = CType(dialog, PropertyPages)
                          ' A Color parameter left at Nothing is Color.Empty, so IsEmpty means no
                          ' colour was passed and the colour tab is left alone.
                          If Not usage.IsEmpty Then
                              pages.TabControl1.SelectedTab = pages.ColorPage
                              ' Pending messages from the tab switch are processed before the
                              ' button's colour is written.
                              Application.DoEvents()
                              pages.SetUsageColor.BackColor = usage
                          End If
                          close(pages)
                      End Sub)
    End Sub
End Class
