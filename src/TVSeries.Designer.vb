<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TVSeries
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
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblEpNum = New System.Windows.Forms.Label
        Me.lblDuration = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lvEpisodes = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.cmuMovies = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuNew = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuWatched = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuWatchSoon = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuDontWatch = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuOpt1 = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuOpt2 = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuOpt3 = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuOpt4 = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuRefreshFile = New System.Windows.Forms.ToolStripMenuItem
        Me.tbFilename = New System.Windows.Forms.TextBox
        Me.tbShortDesc = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblEpID = New System.Windows.Forms.Label
        Me.cmuMovies.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(32, 453)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 18)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Episode #"
        '
        'lblEpNum
        '
        Me.lblEpNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblEpNum.AutoSize = True
        Me.lblEpNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEpNum.Location = New System.Drawing.Point(122, 453)
        Me.lblEpNum.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEpNum.Name = "lblEpNum"
        Me.lblEpNum.Size = New System.Drawing.Size(29, 18)
        Me.lblEpNum.TabIndex = 2
        Me.lblEpNum.Text = "Epi"
        '
        'lblDuration
        '
        Me.lblDuration.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDuration.AutoSize = True
        Me.lblDuration.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDuration.Location = New System.Drawing.Point(122, 482)
        Me.lblDuration.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(74, 18)
        Me.lblDuration.TabIndex = 4
        Me.lblDuration.Text = "Episode #"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(32, 482)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 18)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Duration"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(32, 513)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 18)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Filename"
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(122, 426)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(74, 18)
        Me.lblTitle.TabIndex = 8
        Me.lblTitle.Text = "Episode #"
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(32, 426)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 18)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Title"
        '
        'lvEpisodes
        '
        Me.lvEpisodes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvEpisodes.BackColor = System.Drawing.Color.Gainsboro
        Me.lvEpisodes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvEpisodes.ContextMenuStrip = Me.cmuMovies
        Me.lvEpisodes.Location = New System.Drawing.Point(24, 26)
        Me.lvEpisodes.Margin = New System.Windows.Forms.Padding(4)
        Me.lvEpisodes.Name = "lvEpisodes"
        Me.lvEpisodes.Size = New System.Drawing.Size(604, 388)
        Me.lvEpisodes.TabIndex = 9
        Me.lvEpisodes.UseCompatibleStateImageBehavior = False
        Me.lvEpisodes.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Episodes"
        Me.ColumnHeader1.Width = 575
        '
        'cmuMovies
        '
        Me.cmuMovies.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuNew, Me.cmnuWatched, Me.cmnuWatchSoon, Me.cmnuDontWatch, Me.cmnuOpt1, Me.cmnuOpt2, Me.cmnuOpt3, Me.cmnuOpt4, Me.cmnuRefresh, Me.cmnuRefreshFile})
        Me.cmuMovies.Name = "cmuMovies"
        Me.cmuMovies.Size = New System.Drawing.Size(166, 224)
        '
        'cmnuNew
        '
        Me.cmnuNew.Name = "cmnuNew"
        Me.cmnuNew.Size = New System.Drawing.Size(165, 22)
        Me.cmnuNew.Text = "New"
        '
        'cmnuWatched
        '
        Me.cmnuWatched.Name = "cmnuWatched"
        Me.cmnuWatched.Size = New System.Drawing.Size(165, 22)
        Me.cmnuWatched.Text = "Watched"
        '
        'cmnuWatchSoon
        '
        Me.cmnuWatchSoon.Name = "cmnuWatchSoon"
        Me.cmnuWatchSoon.Size = New System.Drawing.Size(165, 22)
        Me.cmnuWatchSoon.Text = "Watch Soon"
        '
        'cmnuDontWatch
        '
        Me.cmnuDontWatch.Name = "cmnuDontWatch"
        Me.cmnuDontWatch.Size = New System.Drawing.Size(165, 22)
        Me.cmnuDontWatch.Text = "Don't Watch"
        '
        'cmnuOpt1
        '
        Me.cmnuOpt1.Name = "cmnuOpt1"
        Me.cmnuOpt1.Size = New System.Drawing.Size(165, 22)
        Me.cmnuOpt1.Text = "Opt 1"
        Me.cmnuOpt1.Visible = False
        '
        'cmnuOpt2
        '
        Me.cmnuOpt2.Name = "cmnuOpt2"
        Me.cmnuOpt2.Size = New System.Drawing.Size(165, 22)
        Me.cmnuOpt2.Text = "Opt 2"
        Me.cmnuOpt2.Visible = False
        '
        'cmnuOpt3
        '
        Me.cmnuOpt3.Name = "cmnuOpt3"
        Me.cmnuOpt3.Size = New System.Drawing.Size(165, 22)
        Me.cmnuOpt3.Text = "Opt 3"
        Me.cmnuOpt3.Visible = False
        '
        'cmnuOpt4
        '
        Me.cmnuOpt4.Name = "cmnuOpt4"
        Me.cmnuOpt4.Size = New System.Drawing.Size(165, 22)
        Me.cmnuOpt4.Text = "Opt 4"
        Me.cmnuOpt4.Visible = False
        '
        'cmnuRefresh
        '
        Me.cmnuRefresh.Name = "cmnuRefresh"
        Me.cmnuRefresh.Size = New System.Drawing.Size(165, 22)
        Me.cmnuRefresh.Text = "Refresh"
        '
        'cmnuRefreshFile
        '
        Me.cmnuRefreshFile.Name = "cmnuRefreshFile"
        Me.cmnuRefreshFile.Size = New System.Drawing.Size(165, 22)
        Me.cmnuRefreshFile.Text = "Refresh From File"
        '
        'tbFilename
        '
        Me.tbFilename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbFilename.BackColor = System.Drawing.Color.Gainsboro
        Me.tbFilename.Location = New System.Drawing.Point(122, 518)
        Me.tbFilename.Multiline = True
        Me.tbFilename.Name = "tbFilename"
        Me.tbFilename.Size = New System.Drawing.Size(506, 49)
        Me.tbFilename.TabIndex = 10
        '
        'tbShortDesc
        '
        Me.tbShortDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbShortDesc.BackColor = System.Drawing.Color.Gainsboro
        Me.tbShortDesc.Location = New System.Drawing.Point(122, 579)
        Me.tbShortDesc.Multiline = True
        Me.tbShortDesc.Name = "tbShortDesc"
        Me.tbShortDesc.Size = New System.Drawing.Size(506, 95)
        Me.tbShortDesc.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(32, 574)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 18)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Short Desc"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(190, 453)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 18)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Episode ID"
        '
        'lblEpID
        '
        Me.lblEpID.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblEpID.AutoSize = True
        Me.lblEpID.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEpID.Location = New System.Drawing.Point(280, 453)
        Me.lblEpID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEpID.Name = "lblEpID"
        Me.lblEpID.Size = New System.Drawing.Size(74, 18)
        Me.lblEpID.TabIndex = 14
        Me.lblEpID.Text = "Episode #"
        '
        'TVSeries
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(653, 686)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblEpID)
        Me.Controls.Add(Me.tbShortDesc)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbFilename)
        Me.Controls.Add(Me.lvEpisodes)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblDuration)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblEpNum)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TVSeries"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.cmuMovies.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblEpNum As System.Windows.Forms.Label
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lvEpisodes As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tbFilename As System.Windows.Forms.TextBox
    Friend WithEvents tbShortDesc As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmuMovies As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuWatched As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuWatchSoon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuDontWatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuOpt1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuOpt2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuOpt3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuOpt4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuRefreshFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblEpID As System.Windows.Forms.Label
End Class
