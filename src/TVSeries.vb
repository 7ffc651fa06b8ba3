' Shows the episodes of one series record in a list view, fills detail fields from the selected
' episode, and lets the user play, delete, flag and refresh episodes. The caller must set idx
' before the form loads, because Load reads its display name and episode list. Each list item's
' Tag carries its IDXData, and every handler maps it back through LVItoIDX, changes it, and writes
' it to the shared index with AddIndex or by direct assignment. The shared decoding flag keeps the
' filename box from saving while it is filled. Option Compare Text makes every string test here,
' such as "Clear" or bkey(0) = "1", ignore case.
Option Compare Text
Public Class TVSeries
    ''' <summary>
    ''' The series record whose episodes are listed; tbFilename_TextChanged also assigns the
    ''' selected episode record into this same field.
    ''' </summary>
    Friend idx As IDXData
    Private Sub TVSeries_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i, k As Integer
        Dim s As Collection
        Dim leps() As IDXData = Nothing
        Dim lvItem As ListViewItem
        Dim seriesIDX As IDXData

        Me.Text = Me.idx.displayName

        Me.lvEpisodes.SmallImageList = lvImageList

        ' GetAllEpisodes yields integer positions into the shared index, which are looked up one
        ' by one below.
        s = GetAllEpisodes(idx)
        Array.Resize(leps, s.Count)
        ' Each episode has its APData loaded by CheckAPD before use, so the selection handler can
        ' read idx.apd without loading it again.
        For Each k In s
            seriesIDX = index.Item(k)
            CheckAPD(seriesIDX, False)

            leps(i) = seriesIDX
            i = i + 1
        Next

        Array.Sort(leps, New IDXSubsComparer())

        For Each k In s
            seriesIDX = index.Item(k)
            CheckAPD(seriesIDX, False)

            ' The image comes from the record's flags, and the Tag holds the record so later
            ' handlers can get it back through LVItoIDX.
            lvItem = lvEpisodes.Items.Add(seriesIDX.ToString(), GetImageIndex(seriesIDX.flags))
            lvItem.Tag = seriesIDX
        Next

        ' Flags 4 to 7 are optional and user-labelled; their menu entries are shown only when a
        ' label is set, so unlabelled flags stay hidden.
        If flagLabels(4) <> "" Then
            Me.cmnuOpt1.Text = flagLabels(4)
            Me.cmnuOpt1.Visible = True
        End If
        If flagLabels(5) <> "" Then
            Me.cmnuOpt2.Text = flagLabels(5)
            Me.cmnuOpt2.Visible = True
        End If
        If flagLabels(6) <> "" Then
            Me.cmnuOpt3.Text = flagLabels(6)
            Me.cmnuOpt3.Visible = True
        End If
        If flagLabels(7) <> "" Then
            Me.cmnuOpt4.Text = flagLabels(7)
            Me.cmnuOpt4.Visible = True
        End If

        ' EpisodeItemComparer orders the items once they have all been added.
        lvEpisodes.ListViewItemSorter = New EpisodeItemComparer

        ' Selecting the first item raises SelectedIndexChanged, which fills the detail fields on
        ' first display.
        If lvEpisodes.Items.Count > 0 Then lvEpisodes.Items(0).Selected = True
    End Sub

    Private Sub lvEpisodes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvEpisodes.SelectedIndexChanged
        Dim idx As IDXData

        ' Details are shown only for a single selection; no selection or several selected items
        ' blank every field.
        If lvEpisodes.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem
            lvItem = Me.lvEpisodes.SelectedItems.Item(0)
            idx = LVItoIDX(lvItem.Tag)

            Me.lblDuration.Text = idx.apd.duration.ToString()
            Me.lblEpNum.Text = idx.apd.TVEpisode
            ' decoding is raised only while the filename box is filled, so tbFilename_TextChanged
            ' does not take this programmatic change for a user edit and save the record.
            decoding = True
            Me.tbFilename.Text = idx.apd.Filename
            decoding = False
            Me.tbShortDesc.Text = idx.apd.ShortDescription
            Me.lblEpID.Text = idx.apd.TVEpisodeID
            Me.lblTitle.Text = idx.apd.Title
        Else
            Me.lblDuration.Text = ""
            Me.lblEpNum.Text = ""
            Me.lblEpID.Text = ""
            Me.tbFilename.Text = ""
            Me.tbShortDesc.Text = ""
            Me.lblTitle.Text = ""
        End If
    End Sub

    Friend Sub lvEpisodes_Doubleclick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvEpisodes.DoubleClick
        Dim idx As IDXData

        ' Playing needs exactly one selected item and a configured player path; otherwise the
        ' double-click does nothing.
        If lvEpisodes.SelectedItems.Count = 1 AndAlso moviePlayer <> "" Then
            Dim lvItem As ListViewItem
            lvItem = lvEpisodes.SelectedItems.Item(0)
            idx = LVItoIDX(lvItem.Tag)
            CheckAPD(idx, False)

            If idx.apd.Filename IsNot Nothing Then
                If System.IO.File.Exists(idx.apd.Filename) Then
                    Dim player As Process = New Process()

                    player.StartInfo.FileName = moviePlayer
                    ' The file name is wrapped in quotes so a path containing spaces reaches the
                    ' player as one argument.
                    player.StartInfo.Arguments = ControlChars.Quote & idx.apd.Filename & ControlChars.Quote
                    player.Start()
                Else
                    ' A missing file is logged instead of being passed to the player.
                    LogError("File " & idx.apd.Filename & " does not exist.")
                End If
            End If
        End If
    End Sub

    Private Sub lvEpisodes_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvEpisodes.KeyUp
        Dim idx, NewIDX As IDXData
        Dim bkey() As String
        Dim subsIdx, itemIndex As Integer

        ' D or Delete frees each selected record: its status becomes free, its key is rebuilt, and
        ' it is stored back at its idxSub position in the index.
        If e.KeyCode = Keys.D OrElse e.KeyCode = Keys.Delete Then
            For Each lvItem As ListViewItem In lvEpisodes.SelectedItems
                ' Keeps the position of the last item handled, so selection can move to whatever
                ' item slides into that place.
                itemIndex = lvItem.Index
                idx = LVItoIDX(lvItem.Tag)

                idx.status = IDXStatus.free
                idx.key = UpdateIDXKey(idx)
                index(idx.idxSub) = idx

                ' The key is a list of fields separated by ff. Field 0 is "1" for an episode
                ' and "2" for a season. Fields 6 and 7 find the series record whose episode count
                ' is kept.
                bkey = idx.key.Split(ff)
                ' Deleting an episode lowers the series record's TVEpisode count by one, for
                ' example from 10 to 9, loading its APData from brDB first if it is not in memory;
                ' -1 means no series record was found.
                If bkey(0) = "1" Then
                    '* We have deleted an episode. 
                    subsIdx = GetVirtTVShowIndex(bkey(6), bkey(7))
                    If subsIdx <> -1 Then
                        NewIDX = index(subsIdx)
                        If NewIDX.apd Is Nothing Then
                            NewIDX.apd = New APData()
                            NewIDX.apd.ReadAt(brDB, NewIDX.apdOffset, False)
                        End If
                        NewIDX.apd.TVEpisode = NewIDX.apd.TVEpisode - 1
                        AddIndex(NewIDX, True)
                    End If
                ElseIf bkey(0) = "2" Then
                    '* We have deleted a Season.
                    '   Need to delete all the episodes in the season
                    For subsIdx = 0 To index.Count() - 1
                        ' Deleting a season scans the whole index and frees every record that
                        ' IsSeasonEpisode matches to it; those episode records are not removed
                        ' from this list view here.
                        If IsSeasonEpisode(idx, index(subsIdx)) Then
                            NewIDX = index(subsIdx)
                            NewIDX.status = IDXStatus.free
                            NewIDX.key = UpdateIDXKey(NewIDX)
                            AddIndex(NewIDX, True)
                        End If
                    Next
                End If

                lvEpisodes.Items.Remove(lvItem)
            Next

            e.SuppressKeyPress = True

            ' Example: deleting item 4 of 5 leaves 4 items, so index 4 is out of range and the
            ' display is cleared; deleting item 2 selects the item that moved into position 2.
            If lvEpisodes.Items.Count() = 0 Then
                ClearDisplay()
            Else
                If itemIndex < lvEpisodes.Items.Count Then
                    lvEpisodes.Items(itemIndex).Selected = True
                Else
                    ClearDisplay()
                End If
            End If

            Exit Sub
        End If

        ' Space clears the flags on the selection, and with one item selected moves down a row so
        ' the user can step through episodes.
        If e.KeyCode = Keys.Space Then
            ClearCompositeFlag(Me.lvEpisodes)
            If Me.lvEpisodes.SelectedItems.Count() = 1 Then
                SendKeys.Send("{DOWN}")
            End If
            Exit Sub
        End If

        ' flagKeys(i) is the key for flag i. Keys for flags 0 to 3 clear all flags first, and
        ' every flag key clears flag 3 before setting its own flag. Example: the flag 5 key keeps
        ' the other flags, clears flag 3 and sets 5. Exit For stops at the first matching key.
        For i As Integer = 0 To 7
            If e.KeyCode = flagKeys(i) Then
                If i < 4 Then ClearCompositeFlag(lvEpisodes)
                SetCompositeFlag(lvEpisodes, 3, 0)
                SetCompositeFlag(lvEpisodes, i, 1)
                e.SuppressKeyPress = True
                If lvEpisodes.SelectedItems.Count() = 1 Then
                    SendKeys.Send("{DOWN}")
                End If
                Exit For
            End If
        Next
    End Sub

    '* Processing Context Menu Events
    Private Sub cmuMovies_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuMovies.Opened
        ' Each menu caption starts with "Clear" or "Set" depending on whether the flag reads as 1
        ' across the selection. The click handlers decide by this caption, so it must be set
        ' before any click.
        If GetCompositeFlag(lvEpisodes, 0, False) = 1 Then
            Me.cmnuWatched.Text = "Clear Watched"
        Else
            Me.cmnuWatched.Text = "Set Watched"
        End If
        If GetCompositeFlag(lvEpisodes, 1, False) = 1 Then
            Me.cmnuDontWatch.Text = "Clear Don't Watch"
        Else
            Me.cmnuDontWatch.Text = "Set Don't Watch"
        End If
        If GetCompositeFlag(lvEpisodes, 2, False) = 1 Then
            Me.cmnuWatchSoon.Text = "Clear Watch Soon"
        Else
            Me.cmnuWatchSoon.Text = "Set Watch Soon"
        End If
        If GetCompositeFlag(lvEpisodes, 3, False) = 1 Then
            Me.cmnuNew.Text = "Clear New"
        Else
            Me.cmnuNew.Text = "Set New"
        End If
        If flagLabels(4) IsNot Nothing Then
            If GetCompositeFlag(lvEpisodes, 4, False) = 1 Then
                Me.cmnuOpt1.Text = "Clear " & flagLabels(4)
            Else
                Me.cmnuOpt1.Text = "Set " & flagLabels(4)
            End If
        End If
        If flagLabels(5) IsNot Nothing Then
            If GetCompositeFlag(lvEpisodes, 5, False) = 1 Then
                Me.cmnuOpt2.Text = "Clear " & flagLabels(5)
            Else
                Me.cmnuOpt2.Text = "Set " & flagLabels(5)
            End If
        End If
        If flagLabels(6) IsNot Nothing Then
            If GetCompositeFlag(lvEpisodes, 6, False) = 1 Then
                Me.cmnuOpt3.Text = "Clear " & flagLabels(6)
            Else
                Me.cmnuOpt3.Text = "Set " & flagLabels(6)
            End If
        End If
        If flagLabels(7) IsNot Nothing Then
            If GetCompositeFlag(lvEpisodes, 7, False) = 1 Then
                Me.cmnuOpt4.Text = "Clear " & flagLabels(7)
            Else
                Me.cmnuOpt4.Text = "Set " & flagLabels(7)
            End If
        End If
    End Sub

    Private Sub cmnuWatched_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuWatched.Click
        ' Flags 0 to 3 exclude each other: setting one clears the other three, while clearing
        ' touches only the one flag. The same rule applies in the next three handlers.
        If Me.cmnuWatched.Text = "Clear Watched" Then
            SetCompositeFlag(lvEpisodes, 0, 0)
        Else
            SetCompositeFlag(lvEpisodes, 0, 1)
            SetCompositeFlag(lvEpisodes, 1, 0)
            SetCompositeFlag(lvEpisodes, 2, 0)
            SetCompositeFlag(lvEpisodes, 3, 0)
        End If
    End Sub

    Private Sub cmnuDontWatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuDontWatch.Click
        If Me.cmnuDontWatch.Text = "Clear Don't Watch" Then
            SetCompositeFlag(lvEpisodes, 1, 0)
        Else
            SetCompositeFlag(lvEpisodes, 1, 1)
            SetCompositeFlag(lvEpisodes, 0, 0)
            SetCompositeFlag(lvEpisodes, 2, 0)
            SetCompositeFlag(lvEpisodes, 3, 0)
        End If
    End Sub

    Private Sub cmnuWatchSoon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuWatchSoon.Click
        If Me.cmnuWatchSoon.Text = "Clear Watch Soon" Then
            SetCompositeFlag(lvEpisodes, 2, 0)
        Else
            SetCompositeFlag(lvEpisodes, 2, 1)
            SetCompositeFlag(lvEpisodes, 1, 0)
            SetCompositeFlag(lvEpisodes, 0, 0)
            SetCompositeFlag(lvEpisodes, 3, 0)
        End If
    End Sub

    Private Sub cmnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuNew.Click
        If Me.cmnuNew.Text = "Clear New" Then
            SetCompositeFlag(lvEpisodes, 3, 0)
        Else
            SetCompositeFlag(lvEpisodes, 3, 1)
            SetCompositeFlag(lvEpisodes, 1, 0)
            SetCompositeFlag(lvEpisodes, 2, 0)
            SetCompositeFlag(lvEpisodes, 0, 0)
        End If
    End Sub

    Private Sub cmnuOpt1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuOpt1.Click
        Dim s As String
        ' Only the first five characters of the caption set in cmuMovies_Opened are tested, so
        ' "Clear <label>" clears flag 4 and any other caption sets it.
        s = cmnuOpt1.Text.Substring(0, 5)
        If s = "Clear" Then
            SetCompositeFlag(lvEpisodes, 4, 0)
        Else
            SetCompositeFlag(lvEpisodes, 4, 1)
        End If
    End Sub

    Private Sub cmnuOpt2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuOpt2.Click
        Dim s As String
        s = cmnuOpt2.Text.Substring(0, 5)
        If s = "Clear" Then
            SetCompositeFlag(lvEpisodes, 5, 0)
        Else
            SetCompositeFlag(lvEpisodes, 5, 1)
        End If
    End Sub

    Private Sub cmnuOpt3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuOpt3.Click
        Dim s As String
        s = cmnuOpt3.Text.Substring(0, 5)
        If s = "Clear" Then
            SetCompositeFlag(lvEpisodes, 6, 0)
        Else
            SetCompositeFlag(lvEpisodes, 6, 1)
        End If
    End Sub

    Private Sub cmnuOpt4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuOpt4.Click
        Dim s As String
        s = cmnuOpt4.Text.Substring(0, 5)
        If s = "Clear" Then
            SetCompositeFlag(lvEpisodes, 7, 0)
        Else
            SetCompositeFlag(lvEpisodes, 7, 1)
        End If
    End Sub

    Private Sub cmnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRefresh.Click
        Dim apd As APData
        Dim fileName As String
        Dim idx As IDXData

        ' Refresh works on a single record; any other selection count only logs a notice.
        If lvEpisodes.SelectedItems.Count() <> 1 Then
            LogStatus("Only one movie can be refreshed at a time.", EventLogEntryType.Information)
        Else
            Dim lvItem As ListViewItem
            lvItem = lvEpisodes.SelectedItems.Item(0)
            idx = LVItoIDX(lvItem.Tag)

            If idx.apd.Filename Is Nothing Then
                LogStatus("Filename is blank, use Refresh from file", EventLogEntryType.Information)
            Else
                ' The record's stored filename is normalised and its tags are read again;
                ' RefreshMovie merges them into the record only when ReadAP returns data.
                fileName = NormalizeFileName(idx.apd, False)

                apd = ReadAP(fileName)
                If apd IsNot Nothing Then
                    RefreshMovie(apd, idx, True)
                End If
                ' The record is decoded and displayed again even when the read returned nothing.
                DecodeApd(idx.apd)
            End If
        End If
    End Sub

    Private Sub cmnuRefreshFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRefreshFile.Click
        Dim dlgOpen As System.Windows.Forms.OpenFileDialog = New OpenFileDialog()
        Dim idx As IDXData

        dlgOpen.AddExtension = True
        dlgOpen.Multiselect = False
        dlgOpen.CheckFileExists = True
        ' The dialog opens in lastDir and accepts one file that must already exist.
        dlgOpen.InitialDirectory = lastDir
        dlgOpen.Filter = ("All Files (*.*)|*.*")
        dlgOpen.Title = "Open Movie File"

        ' The dialog is shown only when exactly one episode is selected.
        If Me.lvEpisodes.SelectedItems.Count() = 1 Then
            Dim lvItem As ListViewItem
            lvItem = lvEpisodes.SelectedItems.Item(0)
            idx = LVItoIDX(lvItem.Tag)

            ' The record takes the new file's name and tags, and is saved as dirty.
            If dlgOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim apd As APData = ReadAP(dlgOpen.FileName)
                If apd IsNot Nothing Then RefreshMovie(apd, idx, True)
                ' The record is marked dirty and saved even when ReadAP returns Nothing, so the
                ' old data is written back unchanged.
                idx.status = IDXStatus.dirty
                AddIndex(idx, True)

                DecodeApd(idx.apd)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Typed edits go into the selected record; filling the box on selection (decoding) does not.
    ''' </summary>
    Private Sub tbFilename_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFilename.TextChanged
        If Not decoding AndAlso lvEpisodes.SelectedIndices.Count() = 1 Then
            ' The selected record is loaded into the form's idx field, and its APData is made sure
            ' to exist before the filename is changed.
            idx = LVItoIDX(Me.lvEpisodes.SelectedItems.Item(0).Tag)
            CheckAPD(idx, True)
            idx.apd.Filename = tbFilename.Text
            idx.status = IDXStatus.dirty
            AddIndex(idx, True)
            ' The Tag is set again to the record just saved, so later handlers see the new
            ' filename.
            lvEpisodes.Items.Item(Me.lvEpisodes.SelectedIndices.Item(0)).Tag = idx
        End If
    End Sub
End Class
