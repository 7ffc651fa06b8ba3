<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Preferences
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Preferences))
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbFlag1 = New System.Windows.Forms.TextBox
        Me.tbFlag4 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbFlag3 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbFlag2 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbKey1 = New System.Windows.Forms.TextBox
        Me.tbKey4 = New System.Windows.Forms.TextBox
        Me.tbKey3 = New System.Windows.Forms.TextBox
        Me.tbKey2 = New System.Windows.Forms.TextBox
        Me.cbAllEpisodes = New System.Windows.Forms.CheckBox
        Me.cbCheckForUpdates = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbCheckDays = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblFlags = New System.Windows.Forms.Label
        Me.lbFlags = New System.Windows.Forms.ListBox
        Me.tbDirRedirectFrom = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbDirRedirectTo = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.cbOverwrite = New System.Windows.Forms.ComboBox
        Me.cbDisplayYear = New System.Windows.Forms.CheckBox
        Me.cbStripParens = New System.Windows.Forms.CheckBox
        Me.cbSort = New System.Windows.Forms.CheckBox
        Me.tbMoviePlayer = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.btnSetExport = New System.Windows.Forms.Button
        Me.cbAnswerYes = New System.Windows.Forms.CheckBox
        Me.cbUpdateiTunes = New System.Windows.Forms.CheckBox
        Me.cbautoITunes = New System.Windows.Forms.CheckBox
        Me.cbMLDroid = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.OK_Button.Location = New System.Drawing.Point(85, 364)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(125, 39)
        Me.OK_Button.TabIndex = 8
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(286, 364)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(125, 39)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(21, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 16)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Optional Flag 1"
        '
        'tbFlag1
        '
        Me.tbFlag1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbFlag1.Location = New System.Drawing.Point(125, 114)
        Me.tbFlag1.Name = "tbFlag1"
        Me.tbFlag1.Size = New System.Drawing.Size(128, 22)
        Me.tbFlag1.TabIndex = 0
        '
        'tbFlag4
        '
        Me.tbFlag4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbFlag4.Location = New System.Drawing.Point(125, 220)
        Me.tbFlag4.Name = "tbFlag4"
        Me.tbFlag4.Size = New System.Drawing.Size(128, 22)
        Me.tbFlag4.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(21, 220)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 16)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Optional Flag 4"
        '
        'tbFlag3
        '
        Me.tbFlag3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbFlag3.Location = New System.Drawing.Point(125, 183)
        Me.tbFlag3.Name = "tbFlag3"
        Me.tbFlag3.Size = New System.Drawing.Size(128, 22)
        Me.tbFlag3.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(21, 183)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 16)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Optional Flag 3"
        '
        'tbFlag2
        '
        Me.tbFlag2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbFlag2.Location = New System.Drawing.Point(125, 148)
        Me.tbFlag2.Name = "tbFlag2"
        Me.tbFlag2.Size = New System.Drawing.Size(128, 22)
        Me.tbFlag2.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(21, 148)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 16)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Optional Flag 2"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(256, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 16)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Accel  Key"
        '
        'tbKey1
        '
        Me.tbKey1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbKey1.Location = New System.Drawing.Point(274, 114)
        Me.tbKey1.Name = "tbKey1"
        Me.tbKey1.Size = New System.Drawing.Size(41, 22)
        Me.tbKey1.TabIndex = 1
        '
        'tbKey4
        '
        Me.tbKey4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbKey4.Location = New System.Drawing.Point(274, 220)
        Me.tbKey4.Name = "tbKey4"
        Me.tbKey4.Size = New System.Drawing.Size(41, 22)
        Me.tbKey4.TabIndex = 7
        '
        'tbKey3
        '
        Me.tbKey3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbKey3.Location = New System.Drawing.Point(274, 180)
        Me.tbKey3.Name = "tbKey3"
        Me.tbKey3.Size = New System.Drawing.Size(41, 22)
        Me.tbKey3.TabIndex = 5
        '
        'tbKey2
        '
        Me.tbKey2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbKey2.Location = New System.Drawing.Point(274, 148)
        Me.tbKey2.Name = "tbKey2"
        Me.tbKey2.Size = New System.Drawing.Size(41, 22)
        Me.tbKey2.TabIndex = 3
        '
        'cbAllEpisodes
        '
        Me.cbAllEpisodes.AutoSize = True
        Me.cbAllEpisodes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbAllEpisodes.Location = New System.Drawing.Point(24, 15)
        Me.cbAllEpisodes.Name = "cbAllEpisodes"
        Me.cbAllEpisodes.Size = New System.Drawing.Size(160, 20)
        Me.cbAllEpisodes.TabIndex = 15
        Me.cbAllEpisodes.Text = "Show All TV Episodes"
        Me.cbAllEpisodes.UseVisualStyleBackColor = True
        '
        'cbCheckForUpdates
        '
        Me.cbCheckForUpdates.AutoSize = True
        Me.cbCheckForUpdates.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbCheckForUpdates.Location = New System.Drawing.Point(201, 15)
        Me.cbCheckForUpdates.Name = "cbCheckForUpdates"
        Me.cbCheckForUpdates.Size = New System.Drawing.Size(138, 20)
        Me.cbCheckForUpdates.TabIndex = 16
        Me.cbCheckForUpdates.Text = "Check for Updates"
        Me.cbCheckForUpdates.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(333, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(42, 16)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "every"
        '
        'tbCheckDays
        '
        Me.tbCheckDays.Location = New System.Drawing.Point(380, 15)
        Me.tbCheckDays.Name = "tbCheckDays"
        Me.tbCheckDays.Size = New System.Drawing.Size(44, 20)
        Me.tbCheckDays.TabIndex = 18
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(436, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 16)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "days"
        '
        'lblFlags
        '
        Me.lblFlags.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFlags.Location = New System.Drawing.Point(367, 94)
        Me.lblFlags.Name = "lblFlags"
        Me.lblFlags.Size = New System.Drawing.Size(90, 21)
        Me.lblFlags.TabIndex = 62
        Me.lblFlags.Text = "Default Flags"
        '
        'lbFlags
        '
        Me.lbFlags.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFlags.ItemHeight = 16
        Me.lbFlags.Items.AddRange(New Object() {"Watched", "Never Watch", "Watch Soon", "New"})
        Me.lbFlags.Location = New System.Drawing.Point(357, 119)
        Me.lbFlags.Name = "lbFlags"
        Me.lbFlags.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lbFlags.Size = New System.Drawing.Size(111, 132)
        Me.lbFlags.TabIndex = 61
        '
        'tbDirRedirectFrom
        '
        Me.tbDirRedirectFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbDirRedirectFrom.Location = New System.Drawing.Point(125, 263)
        Me.tbDirRedirectFrom.Name = "tbDirRedirectFrom"
        Me.tbDirRedirectFrom.Size = New System.Drawing.Size(157, 22)
        Me.tbDirRedirectFrom.TabIndex = 63
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(21, 266)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(79, 16)
        Me.Label8.TabIndex = 64
        Me.Label8.Text = "Dir Redirect"
        '
        'tbDirRedirectTo
        '
        Me.tbDirRedirectTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbDirRedirectTo.Location = New System.Drawing.Point(311, 263)
        Me.tbDirRedirectTo.Name = "tbDirRedirectTo"
        Me.tbDirRedirectTo.Size = New System.Drawing.Size(157, 22)
        Me.tbDirRedirectTo.TabIndex = 65
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(21, 334)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(157, 16)
        Me.Label9.TabIndex = 66
        Me.Label9.Text = "Overwrite files on backup"
        '
        'cbOverwrite
        '
        Me.cbOverwrite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOverwrite.FormattingEnabled = True
        Me.cbOverwrite.Items.AddRange(New Object() {"Ask", "Yes", "No"})
        Me.cbOverwrite.Location = New System.Drawing.Point(201, 334)
        Me.cbOverwrite.Name = "cbOverwrite"
        Me.cbOverwrite.Size = New System.Drawing.Size(60, 21)
        Me.cbOverwrite.TabIndex = 68
        '
        'cbDisplayYear
        '
        Me.cbDisplayYear.AutoSize = True
        Me.cbDisplayYear.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbDisplayYear.Location = New System.Drawing.Point(24, 41)
        Me.cbDisplayYear.Name = "cbDisplayYear"
        Me.cbDisplayYear.Size = New System.Drawing.Size(105, 20)
        Me.cbDisplayYear.TabIndex = 69
        Me.cbDisplayYear.Text = "Display Year"
        Me.cbDisplayYear.UseVisualStyleBackColor = True
        '
        'cbStripParens
        '
        Me.cbStripParens.AutoSize = True
        Me.cbStripParens.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbStripParens.Location = New System.Drawing.Point(135, 41)
        Me.cbStripParens.Name = "cbStripParens"
        Me.cbStripParens.Size = New System.Drawing.Size(100, 20)
        Me.cbStripParens.TabIndex = 70
        Me.cbStripParens.Text = "Strip Parens"
        Me.cbStripParens.UseVisualStyleBackColor = True
        '
        'cbSort
        '
        Me.cbSort.AutoSize = True
        Me.cbSort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbSort.Location = New System.Drawing.Point(241, 41)
        Me.cbSort.Name = "cbSort"
        Me.cbSort.Size = New System.Drawing.Size(74, 20)
        Me.cbSort.TabIndex = 71
        Me.cbSort.Text = "Sort List"
        Me.cbSort.UseVisualStyleBackColor = True
        '
        'tbMoviePlayer
        '
        Me.tbMoviePlayer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbMoviePlayer.Location = New System.Drawing.Point(125, 292)
        Me.tbMoviePlayer.Name = "tbMoviePlayer"
        Me.tbMoviePlayer.Size = New System.Drawing.Size(285, 22)
        Me.tbMoviePlayer.TabIndex = 72
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(21, 295)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(87, 16)
        Me.Label10.TabIndex = 73
        Me.Label10.Text = "Movie Player"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(416, 291)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(52, 26)
        Me.btnBrowse.TabIndex = 74
        Me.btnBrowse.Text = "Browse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'btnSetExport
        '
        Me.btnSetExport.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnSetExport.Location = New System.Drawing.Point(286, 328)
        Me.btnSetExport.Name = "btnSetExport"
        Me.btnSetExport.Size = New System.Drawing.Size(125, 30)
        Me.btnSetExport.TabIndex = 75
        Me.btnSetExport.Text = "Set Export Fields"
        '
        'cbAnswerYes
        '
        Me.cbAnswerYes.AutoSize = True
        Me.cbAnswerYes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbAnswerYes.Location = New System.Drawing.Point(320, 41)
        Me.cbAnswerYes.Name = "cbAnswerYes"
        Me.cbAnswerYes.Size = New System.Drawing.Size(130, 20)
        Me.cbAnswerYes.TabIndex = 76
        Me.cbAnswerYes.Text = "Answer Yes to All"
        Me.cbAnswerYes.UseVisualStyleBackColor = True
        '
        'cbUpdateiTunes
        '
        Me.cbUpdateiTunes.AutoSize = True
        Me.cbUpdateiTunes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbUpdateiTunes.Location = New System.Drawing.Point(24, 67)
        Me.cbUpdateiTunes.Name = "cbUpdateiTunes"
        Me.cbUpdateiTunes.Size = New System.Drawing.Size(182, 20)
        Me.cbUpdateiTunes.TabIndex = 77
        Me.cbUpdateiTunes.Text = "Update iTunes on Archive"
        Me.cbUpdateiTunes.UseVisualStyleBackColor = True
        '
        'cbautoITunes
        '
        Me.cbautoITunes.AutoSize = True
        Me.cbautoITunes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbautoITunes.Location = New System.Drawing.Point(212, 67)
        Me.cbautoITunes.Name = "cbautoITunes"
        Me.cbautoITunes.Size = New System.Drawing.Size(153, 20)
        Me.cbautoITunes.TabIndex = 78
        Me.cbautoITunes.Text = "Use iTunes Directory"
        Me.cbautoITunes.UseVisualStyleBackColor = True
        '
        'cbMLDroid
        '
        Me.cbMLDroid.AutoSize = True
        Me.cbMLDroid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbMLDroid.Location = New System.Drawing.Point(363, 67)
        Me.cbMLDroid.Name = "cbMLDroid"
        Me.cbMLDroid.Size = New System.Drawing.Size(128, 20)
        Me.cbMLDroid.TabIndex = 79
        Me.cbMLDroid.Text = "MLDroid Support"
        Me.cbMLDroid.UseVisualStyleBackColor = True
        '
        'Preferences
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(495, 413)
        Me.Controls.Add(Me.cbMLDroid)
        Me.Controls.Add(Me.cbautoITunes)
        Me.Controls.Add(Me.cbUpdateiTunes)
        Me.Controls.Add(Me.cbAnswerYes)
        Me.Controls.Add(Me.btnSetExport)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.tbMoviePlayer)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cbSort)
        Me.Controls.Add(Me.cbStripParens)
        Me.Controls.Add(Me.cbDisplayYear)
        Me.Controls.Add(Me.cbOverwrite)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.tbDirRedirectTo)
        Me.Controls.Add(Me.tbDirRedirectFrom)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblFlags)
        Me.Controls.Add(Me.lbFlags)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.tbCheckDays)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cbCheckForUpdates)
        Me.Controls.Add(Me.cbAllEpisodes)
        Me.Controls.Add(Me.tbKey2)
        Me.Controls.Add(Me.tbKey3)
        Me.Controls.Add(Me.tbKey4)
        Me.Controls.Add(Me.tbKey1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbFlag2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.tbFlag3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbFlag4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbFlag1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Preferences"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preferences"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbFlag1 As System.Windows.Forms.TextBox
    Friend WithEvents tbFlag4 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbFlag3 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbFlag2 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbKey1 As System.Windows.Forms.TextBox
    Friend WithEvents tbKey4 As System.Windows.Forms.TextBox
    Friend WithEvents tbKey3 As System.Windows.Forms.TextBox
    Friend WithEvents tbKey2 As System.Windows.Forms.TextBox
    Friend WithEvents cbAllEpisodes As System.Windows.Forms.CheckBox
    Friend WithEvents cbCheckForUpdates As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbCheckDays As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblFlags As System.Windows.Forms.Label
    Friend WithEvents lbFlags As System.Windows.Forms.ListBox
    Friend WithEvents tbDirRedirectFrom As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbDirRedirectTo As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cbOverwrite As System.Windows.Forms.ComboBox
    Friend WithEvents cbDisplayYear As System.Windows.Forms.CheckBox
    Friend WithEvents cbStripParens As System.Windows.Forms.CheckBox
    Friend WithEvents cbSort As System.Windows.Forms.CheckBox
    Friend WithEvents tbMoviePlayer As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnSetExport As System.Windows.Forms.Button
    Friend WithEvents cbAnswerYes As System.Windows.Forms.CheckBox
    Friend WithEvents cbUpdateiTunes As System.Windows.Forms.CheckBox
    Friend WithEvents cbautoITunes As System.Windows.Forms.CheckBox
    Friend WithEvents cbMLDroid As System.Windows.Forms.CheckBox

End Class
