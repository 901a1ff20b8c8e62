Partial Class FileOpenPage
	Inherits System.Windows.Forms.UserControl

   Friend WithEvents SaveComputedValues As System.Windows.Forms.CheckBox
    Friend WithEvents SaveSimResults As System.Windows.Forms.CheckBox
    Friend WithEvents LockFile As System.Windows.Forms.CheckBox
    'UserControl overrides Dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents MaximumMRU As System.Windows.Forms.NumericUpDown
	Friend WithEvents AutoSaveTime As System.Windows.Forms.NumericUpDown
	Friend WithEvents AutoSave As System.Windows.Forms.CheckBox
	Friend WithEvents SaveOnExit As System.Windows.Forms.CheckBox
	Friend WithEvents ReopenOnStartup As System.Windows.Forms.CheckBox
    Friend WithEvents lblRecentFiles As System.Windows.Forms.Label
    Friend WithEvents lblMinutes As System.Windows.Forms.Label
    Friend WithEvents lblAlle As System.Windows.Forms.Label

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.MaximumMRU = New System.Windows.Forms.NumericUpDown
        Me.lblRecentFiles = New System.Windows.Forms.Label
        Me.lblMinutes = New System.Windows.Forms.Label
        Me.lblAlle = New System.Windows.Forms.Label
        Me.AutoSaveTime = New System.Windows.Forms.NumericUpDown
        Me.AutoSave = New System.Windows.Forms.CheckBox
        Me.SaveOnExit = New System.Windows.Forms.CheckBox
        Me.ReopenOnStartup = New System.Windows.Forms.CheckBox
        Me.SaveComputedValues = New System.Windows.Forms.CheckBox
        Me.SaveSimResults = New System.Windows.Forms.CheckBox
        Me.LockFile = New System.Windows.Forms.CheckBox
        CType(Me.MaximumMRU, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AutoSaveTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MaximumMRU
        '
        Me.MaximumMRU.Location = New System.Drawing.Point(248, 187)
        Me.MaximumMRU.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.MaximumMRU.Name = "MaximumMRU"
        Me.MaximumMRU.Size = New System.Drawing.Size(64, 20)
        Me.MaximumMRU.TabIndex = 18
        Me.MaximumMRU.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'lblRecentFiles
        '
        Me.lblRecentFiles.Location = New System.Drawing.Point(16, 187)
        Me.lblRecentFiles.Name = "lblRecentFiles"
        Me.lblRecentFiles.Size = New System.Drawing.Size(224, 23)
        Me.lblRecentFiles.TabIndex = 17
        Me.lblRecentFiles.Text = "Anzahl zuletzt benutzer Dateien im Menü"
        '
        'lblMinutes
        '
        Me.lblMinutes.Location = New System.Drawing.Point(176, 154)
        Me.lblMinutes.Name = "lblMinutes"
        Me.lblMinutes.Size = New System.Drawing.Size(100, 23)
        Me.lblMinutes.TabIndex = 15
        Me.lblMinutes.Text = "Minuten"
        '
        'lblAlle
        '
        Me.lblAlle.Location = New System.Drawing.Point(48, 152)
        Me.lblAlle.Name = "lblAlle"
        Me.lblAlle.Size = New System.Drawing.Size(48, 23)
        Me.lblAlle.TabIndex = 14
        Me.lblAlle.Text = "alle"
        '
        'AutoSaveTime
        '
        Me.AutoSaveTime.Location = New System.Drawing.Point(104, 152)
        Me.AutoSaveTime.Name = "AutoSaveTime"
        Me.AutoSaveTime.Size = New System.Drawing.Size(64, 20)
        Me.AutoSaveTime.TabIndex = 13
        Me.AutoSaveTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.AutoSaveTime.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'AutoSave
        '
        Me.AutoSave.Location = New System.Drawing.Point(16, 129)
        Me.AutoSave.Name = "AutoSave"
        Me.AutoSave.Size = New System.Drawing.Size(256, 24)
        Me.AutoSave.TabIndex = 12
        Me.AutoSave.Text = "Automatisch Speichern"
        '
        'SaveOnExit
        '
        Me.SaveOnExit.Location = New System.Drawing.Point(16, 37)
        Me.SaveOnExit.Name = "SaveOnExit"
        Me.SaveOnExit.Size = New System.Drawing.Size(344, 24)
        Me.SaveOnExit.TabIndex = 11
        Me.SaveOnExit.Text = "Beim Beenden automatisch speichern"
        '
        'ReopenOnStartup
        '
        Me.ReopenOnStartup.Location = New System.Drawing.Point(16, 13)
        Me.ReopenOnStartup.Name = "ReopenOnStartup"
        Me.ReopenOnStartup.Size = New System.Drawing.Size(312, 24)
        Me.ReopenOnStartup.TabIndex = 10
        Me.ReopenOnStartup.Text = "Letzte Datei nach dem Start automatisch öffnen"
        '
        'SaveComputedValues
        '
        Me.SaveComputedValues.Location = New System.Drawing.Point(16, 105)
        Me.SaveComputedValues.Name = "SaveComputedValues"
        Me.SaveComputedValues.Size = New System.Drawing.Size(311, 24)
        Me.SaveComputedValues.TabIndex = 20
        Me.SaveComputedValues.Text = "Andere berechenbare Werte speichern"
        '
        'SaveSimResults
        '
        Me.SaveSimResults.Location = New System.Drawing.Point(16, 61)
        Me.SaveSimResults.Name = "SaveSimResults"
        Me.SaveSimResults.Size = New System.Drawing.Size(312, 24)
        Me.SaveSimResults.TabIndex = 19
        Me.SaveSimResults.Text = "Simulationsergebnisse speichern"
        '
        'LockFile
        '
        Me.LockFile.Location = New System.Drawing.Point(16, 84)
        Me.LockFile.Name = "LockFile"
        Me.LockFile.Size = New System.Drawing.Size(312, 24)
        Me.LockFile.TabIndex = 21
        Me.LockFile.Text = "Datei nach dem Öffnen sperren"
        '
        'FileOpenPage
        '
        Me.Controls.Add(Me.LockFile)
        Me.Controls.Add(Me.SaveComputedValues)
        Me.Controls.Add(Me.SaveSimResults)
        Me.Controls.Add(Me.MaximumMRU)
        Me.Controls.Add(Me.lblRecentFiles)
        Me.Controls.Add(Me.lblMinutes)
        Me.Controls.Add(Me.lblAlle)
        Me.Controls.Add(Me.AutoSaveTime)
        Me.Controls.Add(Me.AutoSave)
        Me.Controls.Add(Me.SaveOnExit)
        Me.Controls.Add(Me.ReopenOnStartup)
        Me.Name = "FileOpenPage"
        Me.Size = New System.Drawing.Size(330, 205)
        CType(Me.MaximumMRU, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AutoSaveTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
