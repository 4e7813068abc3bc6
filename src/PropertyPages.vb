''' <summary>
''' A settings dialog: on load it ticks the three style choices from saved settings, and the colour
''' buttons open a picker that stores the chosen colour in the button's own BackColor. OK copies the
''' ticks back to settings and, outside the demo version, copies the matching dictionary file into
''' the Data folder before saving. Cancel reloads the saved settings, dropping any unsaved changes.
''' </summary>
Public Class PropertyPages

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Update()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        ' Close does not end this handler, so the settings writes and file copy below still run.
        My.Settings.GeneralStyleChecked = GeneralPublic.Checked
        My.Settings.TechnicalIsChecked = Technical.Checked
        My.Settings.FictionIsChecked = Fiction.Checked
        If My.Settings.DemoVersion = False Then
            ' If several boxes are ticked, Technical wins over General, then Fiction. If none is
            ' ticked, nothing is copied. The copy overwrites the target, which is found from the
            ' current directory, not the startup path.
            If My.Settings.TechnicalIsChecked Then
                My.Computer.FileSystem.CopyFile(Application.StartupPath & "\Technical.RWCONFIG.DCT", ".\Data\RWCONFIG.DCT", True)
            ElseIf My.Settings.GeneralStyleChecked Then
                My.Computer.FileSystem.CopyFile(Application.StartupPath & "\GeneralBusiness.RWCONFIG.DCT", ".\Data\RWCONFIG.DCT", True)
            ElseIf My.Settings.FictionIsChecked Then
                My.Computer.FileSystem.CopyFile(Application.StartupPath & "\Fiction.RWCONFIG.DCT", ".\Data\RWCONFIG.DCT", True)
            End If
        End If
        My.Settings.Save()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        My.Settings.Reload()
        Me.Close()
    End Sub

    Private Sub SetColor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetUsageColor.Click, SetStyleColor.Click, SetPunctuationColor.Click, SetGrammarColor.Click, SetCapitalizationColor.Click, SetFleschKincaidColor.Click, SetFogColor.Click, SetRelativeStrengthColor.Click, SetDescriptiveIndexColor.Click, SetParagraphBackColor.Click, SetJargonIndexColor.Click
        Dim colorPane As New ColorDialog
        Dim thisButton As Button
        thisButton = sender
        ' The picker opens on the button's present colour and changes it only on OK.
        colorPane.Color = thisButton.BackColor
        colorPane.AnyColor = True
        colorPane.FullOpen = True
        colorPane.AllowFullOpen = True
        If colorPane.ShowDialog = Windows.Forms.DialogResult.OK Then
            thisButton.BackColor = colorPane.Color
        End If
    End Sub

    Private Sub PropertyPages_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GeneralPublic.Checked = My.Settings.GeneralStyleChecked
        Fiction.Checked = My.Settings.FictionIsChecked
        Technical.Checked = My.Settings.TechnicalIsChecked
    End Sub
End Class
