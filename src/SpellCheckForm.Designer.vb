<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpellCheckForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpellCheckForm))
        Me.checkBtn = New System.Windows.Forms.Button()
        Me.checkWordTextBox = New System.Windows.Forms.TextBox()
        Me.closeBtn = New System.Windows.Forms.Button()
        Me.changeAllBtn = New System.Windows.Forms.Button()
        Me.changeBtn = New System.Windows.Forms.Button()
        Me.doneBtn = New System.Windows.Forms.Button()
        Me.suggestionsComboBox = New System.Windows.Forms.ComboBox()
        Me.ignoreBtn = New System.Windows.Forms.Button()
        Me.ignoreAllBtn = New System.Windows.Forms.Button()
        Me.spellControl = New NetSpell.SpellChecker.Spelling()
        Me.spellCheckAssembler1 = New NetSpell.SpellChecker.SpellCheckAssembler()
        Me.autoDoneTimer = New System.Windows.Forms.Timer(Me.components)
        Me.addToDictButton = New System.Windows.Forms.Button()
        Me.suggestionsLabel = New System.Windows.Forms.Label()
        Me.lblReplace = New System.Windows.Forms.Label()
        Me.lblMisspelled = New System.Windows.Forms.Label()
        Me.lblSpanish = New System.Windows.Forms.Label()
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.lblFrench = New System.Windows.Forms.Label()
        Me.cboLanguage2 = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'checkBtn
        '
        Me.checkBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.checkBtn.Location = New System.Drawing.Point(168, 8)
        Me.checkBtn.Name = "checkBtn"
        Me.checkBtn.Size = New System.Drawing.Size(56, 24)
        Me.checkBtn.TabIndex = 1
        Me.checkBtn.Text = "Check"
        '
        'checkWordTextBox
        '
        Me.checkWordTextBox.Location = New System.Drawing.Point(88, 8)
        Me.checkWordTextBox.Name = "checkWordTextBox"
        Me.checkWordTextBox.Size = New System.Drawing.Size(72, 20)
        Me.checkWordTextBox.TabIndex = 1
        Me.checkWordTextBox.Text = "Word"
        '
        'closeBtn
        '
        Me.closeBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.closeBtn.Location = New System.Drawing.Point(240, 39)
        Me.closeBtn.Name = "closeBtn"
        Me.closeBtn.Size = New System.Drawing.Size(88, 24)
        Me.closeBtn.TabIndex = 9
        Me.closeBtn.Text = "Close"
        '
        'changeAllBtn
        '
        Me.changeAllBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.changeAllBtn.Location = New System.Drawing.Point(152, 39)
        Me.changeAllBtn.Name = "changeAllBtn"
        Me.changeAllBtn.Size = New System.Drawing.Size(88, 24)
        Me.changeAllBtn.TabIndex = 3
        Me.changeAllBtn.Text = "Change &All"
        '
        'changeBtn
        '
        Me.changeBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.changeBtn.Location = New System.Drawing.Point(64, 39)
        Me.changeBtn.Name = "changeBtn"
        Me.changeBtn.Size = New System.Drawing.Size(88, 24)
        Me.changeBtn.TabIndex = 2
        Me.changeBtn.Text = "&Change"
        '
        'doneBtn
        '
        Me.doneBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.doneBtn.Location = New System.Drawing.Point(176, 240)
        Me.doneBtn.Name = "doneBtn"
        Me.doneBtn.Size = New System.Drawing.Size(152, 24)
        Me.doneBtn.TabIndex = 6
        Me.doneBtn.Text = "Done"
        '
        'suggestionsComboBox
        '
        Me.suggestionsComboBox.DropDownWidth = 200
        Me.suggestionsComboBox.ItemHeight = 13
        Me.suggestionsComboBox.Location = New System.Drawing.Point(8, 80)
        Me.suggestionsComboBox.MaxDropDownItems = 20
        Me.suggestionsComboBox.Name = "suggestionsComboBox"
        Me.suggestionsComboBox.Size = New System.Drawing.Size(320, 21)
        Me.suggestionsComboBox.TabIndex = 8
        '
        'ignoreBtn
        '
        Me.ignoreBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ignoreBtn.Location = New System.Drawing.Point(8, 39)
        Me.ignoreBtn.Name = "ignoreBtn"
        Me.ignoreBtn.Size = New System.Drawing.Size(48, 24)
        Me.ignoreBtn.TabIndex = 1
        Me.ignoreBtn.Text = "&Ignore"
        '
        'ignoreAllBtn
        '
        Me.ignoreAllBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ignoreAllBtn.Location = New System.Drawing.Point(56, 243)
        Me.ignoreAllBtn.Name = "ignoreAllBtn"
        Me.ignoreAllBtn.Size = New System.Drawing.Size(112, 24)
        Me.ignoreAllBtn.TabIndex = 7
        Me.ignoreAllBtn.Text = "Ignore All"
        '
        'spellControl
        '
        Me.spellControl.AllowNumberWithLetters = False
        Me.spellControl.ConsiderationRange = 500
        '
        'spellCheckAssembler1
        '
        Me.spellCheckAssembler1.Spell = Me.spellControl
        '
        'autoDoneTimer
        '
        Me.autoDoneTimer.Enabled = True
        Me.autoDoneTimer.Interval = 2000
        '
        'addToDictButton
        '
        Me.addToDictButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.addToDictButton.Location = New System.Drawing.Point(8, 241)
        Me.addToDictButton.Name = "addToDictButton"
        Me.addToDictButton.Size = New System.Drawing.Size(48, 24)
        Me.addToDictButton.TabIndex = 5
        Me.addToDictButton.Text = "+ Dict."
        '
        'suggestionsLabel
        '
        Me.suggestionsLabel.AutoSize = True
        Me.suggestionsLabel.BackColor = System.Drawing.Color.Transparent
        Me.suggestionsLabel.Location = New System.Drawing.Point(8, 64)
        Me.suggestionsLabel.Name = "suggestionsLabel"
        Me.suggestionsLabel.Size = New System.Drawing.Size(65, 13)
        Me.suggestionsLabel.TabIndex = 16
        Me.suggestionsLabel.Text = "Suggestions"
        '
        'lblReplace
        '
        Me.lblReplace.AutoSize = True
        Me.lblReplace.BackColor = System.Drawing.Color.Transparent
        Me.lblReplace.Location = New System.Drawing.Point(8, 11)
        Me.lblReplace.Name = "lblReplace"
        Me.lblReplace.Size = New System.Drawing.Size(56, 13)
        Me.lblReplace.TabIndex = 17
        Me.lblReplace.Text = "Replace"
        '
        'lblMisspelled
        '
        Me.lblMisspelled.AutoSize = True
        Me.lblMisspelled.BackColor = System.Drawing.Color.Transparent
        Me.lblMisspelled.Location = New System.Drawing.Point(64, 40)
        Me.lblMisspelled.Name = "lblMisspelled"
        Me.lblMisspelled.Size = New System.Drawing.Size(0, 13)
        Me.lblMisspelled.TabIndex = 18
        '
        'lblSpanish
        '
        Me.lblSpanish.AutoSize = True
        Me.lblSpanish.BackColor = System.Drawing.Color.Transparent
        Me.lblSpanish.Location = New System.Drawing.Point(232, 104)
        Me.lblSpanish.Name = "lblSpanish"
        Me.lblSpanish.Size = New System.Drawing.Size(46, 13)
        Me.lblSpanish.TabIndex = 36
        Me.lblSpanish.Text = "Spanish"
        '
        'cboLanguage
        '
        Me.cboLanguage.Items.AddRange(New Object() {"American English", "British English", "Australian English", "Canadian English", "South African English", "Spanish"})
        Me.cboLanguage.Location = New System.Drawing.Point(8, 120)
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.Size = New System.Drawing.Size(216, 21)
        Me.cboLanguage.TabIndex = 33
        '
        'lblFrench
        '
        Me.lblFrench.AutoSize = True
        Me.lblFrench.BackColor = System.Drawing.Color.Transparent
        Me.lblFrench.Location = New System.Drawing.Point(232, 144)
        Me.lblFrench.Name = "lblFrench"
        Me.lblFrench.Size = New System.Drawing.Size(39, 13)
        Me.lblFrench.TabIndex = 38
        Me.lblFrench.Text = "French"
        '
        'cboLanguage2
        '
        Me.cboLanguage2.Items.AddRange(New Object() {"American English", "British English", "Australian English", "Canadian English", "South African English", "Spanish"})
        Me.cboLanguage2.Location = New System.Drawing.Point(8, 160)
        Me.cboLanguage2.Name = "cboLanguage2"
        Me.cboLanguage2.Size = New System.Drawing.Size(216, 21)
        Me.cboLanguage2.TabIndex = 37
        '
        'SpellCheckForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(336, 270)
        Me.Controls.Add(Me.lblSpanish)
        Me.Controls.Add(Me.cboLanguage)
        Me.Controls.Add(Me.lblFrench)
        Me.Controls.Add(Me.cboLanguage2)
        Me.Controls.Add(Me.lblMisspelled)
        Me.Controls.Add(Me.lblReplace)
        Me.Controls.Add(Me.suggestionsLabel)
        Me.Controls.Add(Me.addToDictButton)
        Me.Controls.Add(Me.ignoreAllBtn)
        Me.Controls.Add(Me.ignoreBtn)
        Me.Controls.Add(Me.suggestionsComboBox)
        Me.Controls.Add(Me.doneBtn)
        Me.Controls.Add(Me.changeBtn)
        Me.Controls.Add(Me.changeAllBtn)
        Me.Controls.Add(Me.closeBtn)
        Me.Controls.Add(Me.checkBtn)
        Me.Controls.Add(Me.checkWordTextBox)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SpellCheckForm"
        Me.Opacity = 0.85R
        Me.Text = "Spell Check"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents checkBtn As System.Windows.Forms.Button
    Friend WithEvents checkWordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents closeBtn As System.Windows.Forms.Button
    Friend WithEvents changeAllBtn As System.Windows.Forms.Button
    Friend WithEvents changeBtn As System.Windows.Forms.Button
    Friend WithEvents doneBtn As System.Windows.Forms.Button
    Friend WithEvents suggestionsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ignoreBtn As System.Windows.Forms.Button
    Friend WithEvents ignoreAllBtn As System.Windows.Forms.Button
    Friend WithEvents spellControl As NetSpell.SpellChecker.Spelling
    Friend WithEvents spellCheckAssembler1 As NetSpell.SpellChecker.SpellCheckAssembler
    Friend WithEvents autoDoneTimer As System.Windows.Forms.Timer
    Friend WithEvents addToDictButton As System.Windows.Forms.Button
    Friend WithEvents suggestionsLabel As System.Windows.Forms.Label
    Friend WithEvents lblReplace As System.Windows.Forms.Label
    Friend WithEvents lblMisspelled As System.Windows.Forms.Label
    Friend WithEvents lblSpanish As System.Windows.Forms.Label
    Friend WithEvents cboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents lblFrench As System.Windows.Forms.Label
    Friend WithEvents cboLanguage2 As System.Windows.Forms.ComboBox
End Class
