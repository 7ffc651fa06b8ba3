' Handles the movie list in the main form. It provides menu and key commands that set or clear
' each entry's eight flags, refresh an entry from its media file, delete entries along with their
' TV-show records, filter the list, and copy or move media files elsewhere. Most commands start
' from a selected list item, read its record through LVItoIDX, change the IDXData, and store it
' again with AddIndex, setting IDXDirty. DoSearch rebuilds the list from the whole index through
' FilterFnc delegates, and holds decoding True while doing so, which keeps the selection and
' filename handlers from acting on half-built state. Option Compare Text makes every string
' comparison here case-insensitive, including the menu-caption checks.
Option Compare Text

Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO
Imports System.Management


Partial Public Class mainForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The menu caption decides the action. When it reads Clear Watched, only flag 0 is cleared;
    ''' otherwise flag 0 is set and flags 1 to 3 are cleared. This makes flags 0 to 3 a single
    ''' choice among four states, and the next three handlers repeat the pattern for flags 1, 2 and
    ''' 3.
    ''' </summary>
    Private Sub cmnuWatched_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuWatched.Click
        If cmnuWatched.Text = "Clear Watched" Then
            SetCompositeFlag(lvMovies, 0, 0)
        Else
            SetCompositeFlag(lvMovies, 0, 1)
            SetCompositeFlag(lvMovies, 1, 0)
            SetCompositeFlag(lvMovies, 2, 0)
            SetCompositeFlag(lvMovies, 3, 0)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as Watched: setting flag 1 clears flags 0, 2 and 3.
    ''' </summary>
    Private Sub cmnuDontWatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuDontWatch.Click
        If cmnuDontWatch.Text = "Clear Don't Watch" Then
            SetCompositeFlag(lvMovies, 1, 0)
        Else
            SetCompositeFlag(lvMovies, 1, 1)
            SetCompositeFlag(lvMovies, 0, 0)
            SetCompositeFlag(lvMovies, 2, 0)
            SetCompositeFlag(lvMovies, 3, 0)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern: setting flag 2 clears flags 0, 1 and 3.
    ''' </summary>
    Private Sub cmnuWatchSoon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuWatchSoon.Click
        If cmnuWatchSoon.Text = "Clear Watch Soon" Then
            SetCompositeFlag(lvMovies, 2, 0)
        Else
            SetCompositeFlag(lvMovies, 2, 1)
            SetCompositeFlag(lvMovies, 1, 0)
            SetCompositeFlag(lvMovies, 0, 0)
            SetCompositeFlag(lvMovies, 3, 0)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern: setting flag 3 clears flags 0 to 2.
    ''' </summary>
    Private Sub cmnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuNew.Click
        If cmnuNew.Text = "Clear New" Then
            SetCompositeFlag(lvMovies, 3, 0)
        Else
            SetCompositeFlag(lvMovies, 3, 1)
            SetCompositeFlag(lvMovies, 1, 0)
            SetCompositeFlag(lvMovies, 2, 0)
            SetCompositeFlag(lvMovies, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Flags 4 to 7 are independent, so setting one leaves the others as they are. Any caption
    ''' starting with Clear, in any case, clears the flag. Substring(0, 5) needs a caption of at
    ''' least five characters.
    ''' </summary>
    Private Sub cmnuOpt1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuOpt1.Click
        If cmnuOpt1.Text.Substring(0, 5) = "Clear" Then
            SetCompositeFlag(lvMovies, 4, 0)
        Else
            SetCompositeFlag(lvMovies, 4, 1)
        End If
    End Sub

    Private Sub cmnuOpt2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuOpt2.Click
        If cmnuOpt2.Text.Substring(0, 5) = "Clear" Then
            SetCompositeFlag(lvMovies, 5, 0)
        Else
            SetCompositeFlag(lvMovies, 5, 1)
        End If
    End Sub

    Private Sub cmnuOpt3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuOpt3.Click
        If cmnuOpt3.Text.Substring(0, 5) = "Clear" Then
            SetCompositeFlag(lvMovies, 6, 0)
        Else
            SetCompositeFlag(lvMovies, 6, 1)
        End If
    End Sub

    Private Sub cmnuOpt4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuOpt4.Click
        If cmnuOpt4.Text.Substring(0, 5) = "Clear" Then
            SetCompositeFlag(lvMovies, 7, 0)
        Else
            SetCompositeFlag(lvMovies, 7, 1)
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the metadata of a single selected entry from the file its record names; a multiple
    ''' or empty selection is refused with a status message.
    ''' </summary>
    Private Sub cmnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRefresh.Click

        Dim idx As IDXData
        Dim lvi As ListViewItem
        Dim tag As Object

        If lvMovies.SelectedItems.Count <> 1 Then
            LogStatus("Only one movie can be refreshed at a time.", EventLogEntryType.Information)
            Return
        End If

        IDXDirty = True
        lvi = lvMovies.SelectedItems(0)
        ' The tag is copied out, given to LVItoIDX and stored back, so any change LVItoIDX makes
        ' to the variable reaches the item; the form uses the same three steps wherever it reads
        ' an item's record.
        tag = lvi.Tag
        idx = LVItoIDX(tag)
        lvi.Tag = tag

        If idx.apd.Filename Is Nothing Then
            LogStatus("Filename is blank, use Refresh from file", EventLogEntryType.Information)
            Return
        Else
            ' NormalizeFileName is called with False here, while BackupFile passes autoITunes.
            Dim apd As APData = ReadAP(NormalizeFileName(idx.apd, False))
            ' If ReadAP returns Nothing, the record is not marked dirty, RefreshMovie is
            ' skipped and the entry keeps its own details.
            If Not apd Is Nothing Then
                IDXDirty = True
                idx.status = IDXStatus.dirty
                RefreshMovie(apd, idx, True)
            End If
        End If

        ' Runs whether or not the read succeeded, so the details panel always shows the record as
        ' it now stands.
        DecodeApd(idx.apd)
        LogStatus("Refresh complete.", EventLogEntryType.Information)
    End Sub

    ''' <summary>
    ''' Unlike cmnuRefresh, the user picks the file, and the record's APData is replaced by what
    ''' ReadAP returns for it, filename included. Nothing happens unless exactly one item is
    ''' selected.
    ''' </summary>
    Private Sub cmnuRefreshFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRefreshFile.Click

        Dim idx As IDXData
        Dim fd As New OpenFileDialog

        fd.AddExtension = True
        fd.Multiselect = False
        fd.CheckFileExists = True
        fd.InitialDirectory = lastDir
        fd.Filter = "Movies (*.mp4; *.m4v)|*.mp4;*.m4v|All Files (*.*)|*.*"
        fd.Title = "Open Movie File"

        If lvMovies.SelectedItems.Count = 1 Then

            With lvMovies.SelectedItems(0)
                Dim tag As Object = .Tag
                idx = LVItoIDX(tag)
                .Tag = tag

                If fd.ShowDialog = DialogResult.OK Then
                    ' IDXDirty is set before the read, so the index is flagged as changed even
                    ' when the chosen file cannot be read.
                    IDXDirty = True
                    Dim apd As APData = ReadAP(fd.FileName)
                    ' A file that cannot be opened leaves the entry as it was.
                    If apd Is Nothing Then Exit Sub
                    idx.apd = apd
                    idx.status = IDXStatus.dirty

                    RefreshMovie(idx.apd, idx, True)
                    DecodeApd(idx.apd)
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' The StreamWriter overwrites any earlier log in DBPath. An IOException is reported as another
    ''' running copy holding the file, and any other failure reports its message. AutoFlush writes
    ''' each line at once, so the log stays complete if the program ends abruptly.
    ''' </summary>
    Private Function OpenLogFile() As Boolean
        Try
            LogFile = New StreamWriter(DBPath & "\MovieLibrary.log")
            LogFile.AutoFlush = True
        Catch ioe As IOException
            LogError("Could not create log file, is another copy of MovieLibrary running?")
            Return False
        Catch e As Exception
            LogError("Could not create log file: " & e.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Copies the entry's media file into topath or, when archive is True, moves it there and
    ''' repoints the record. topath must end with a path separator, because names are appended
    ''' directly. For example, with autoITunes on, "E:\Backup\" and a TV show named Lost give
    ''' "E:\Backup\TV Shows\Lost\" plus the file name. A missing filename or missing source file
    ''' only logs a message.
    ''' </summary>
    Private Sub BackupFile(ByVal idx As IDXData, ByVal topath As String, ByVal archive As Boolean)

        If idx.apd.Filename Is Nothing Then
            LogStatus("No filename in record.", EventLogEntryType.Information)
            Return
        End If

        Dim frompath As String = NormalizeFileName(idx.apd, autoITunes)
        If Not File.Exists(frompath) Then
            LogStatus(frompath & " does not exist.", EventLogEntryType.Information)
            Return
        End If

        If autoITunes Then
            If idx.apd.Kind = tvShow AndAlso idx.apd.TVShow <> "" Then
                topath = topath & "TV Shows\" & idx.apd.TVShow & "\"
            Else
                topath = topath & "Movies\"
            End If
        End If

        ' Creates the whole destination folder chain when needed, so the copy or move below never
        ' fails for a missing folder.
        If Not Directory.Exists(Path.GetFullPath(topath)) Then
            Directory.CreateDirectory(Path.GetFullPath(topath))
        End If

        ' The file name comes from the record's Filename, not from the normalized source path.
        topath = topath & Path.GetFileName(idx.apd.Filename)

        ' Stops a file being copied onto itself, which the overwrite step below would otherwise
        ' delete before copying.
        If Path.GetFullPath(topath) = Path.GetFullPath(frompath) Then
            LogStatus("File " & topath & " is the file itself, skipped.", EventLogEntryType.Information)
            Return
        End If

        If File.Exists(topath) Then
            ' overwrite 0 asks the user, 1 deletes the existing file silently, and 2 keeps it and
            ' skips the copy; any other value stops with a message.
            Select Case overwrite
                Case 0
                    If MsgBox("File " & topath & " exists.  Overwrite?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                        Return
                    Else
                        File.Delete(topath)
                    End If
                Case 1
                    File.Delete(topath)
                Case 2
                    LogStatus("File " & topath & " exists, copy skipped.", EventLogEntryType.Information)
                    Return
                Case Else
                    LogStatus("Invalid value for overwrite, set in preferences.", EventLogEntryType.Information)
                    Return
            End Select
        End If

        If archive Then

            Try
                ' AllDialogs shows the Windows progress and conflict dialogs. A user cancel raises
                ' OperationCanceledException, which returns quietly without a log entry.
                FileIO.FileSystem.MoveFile(frompath, topath, UIOption.AllDialogs, UICancelOption.ThrowException)
            Catch e As OperationCanceledException
                Return
            Catch e As Exception
                LogStatus("Could not move " & frompath & ".  Error = " & e.Message, EventLogEntryType.Information)
                Return
            End Try

            ' iTunes is updated only after the move succeeded, and is attached first if it is not
            ' already.
            If updateiTunes Then
                If Not iTunesAttached Then
                    AttachToITunes()
                End If
                ITunesMove(frompath, topath, idx.apd)
            End If
            ' The record now points to the new location and is stored again, so the index follows
            ' the moved file.
            idx.apd.Filename = topath
            idx.status = IDXStatus.dirty
            AddIndex(idx, True)
            LogStatus("Archived: " & frompath & " to " & topath, EventLogEntryType.Information)

        Else

            ' The title bar shows progress, and DoEvents lets the form repaint before the blocking
            ' copy starts. A copy leaves the record unchanged.
            Me.Text = "Copying " & frompath & " to " & topath
            Application.DoEvents()

            Try
                FileIO.FileSystem.CopyFile(frompath, topath, UIOption.AllDialogs, UICancelOption.ThrowException)
            Catch e As OperationCanceledException
                Return
            Catch e As Exception
                LogStatus("Failed backing up file " & frompath & ".  " & e.Message, EventLogEntryType.Information)
                Return
            End Try

            LogStatus("Copied: " & frompath & " to " & topath, EventLogEntryType.Information)
        End If

    End Sub

    ''' <summary>
    ''' Ctrl plus one of the eight flag keys filters the list to entries carrying that flag. Flag i
    ''' becomes the bit 1 &lt;&lt; i; for example, the key for flag 2 gives filterFlag 4. Ctrl with
    ''' any other key leaves filters empty, and FillLV then restores the full list.
    ''' </summary>
    Private Sub lvMovies_KeyUp(ByVal Sender As Object, ByVal e As KeyEventArgs) Handles lvMovies.KeyUp

        If e.Modifiers = Keys.Control Then

            Dim i As Integer
            Dim filters As New ArrayList

            ' Releasing Ctrl itself, or Ctrl+Down, leaves the list as it is.
            If e.KeyCode = Keys.ControlKey Or e.KeyCode = Keys.Down Then
                Return
            End If

            filterFlag = 0
            For i = 0 To 7
                If e.KeyCode = flagKeys(i) Then
                    filterFlag = 1 << i
                    filters.Add(New FilterFnc(AddressOf FilterByFlag))
                    Exit For
                End If
            Next

            If filters.Count = 0 Then
                FillLV()
            Else
                DoSearch(filters)
            End If

            Return
        ElseIf e.Modifiers = Keys.Alt Then
            If e.KeyCode = Keys.P Or e.KeyCode = Keys.V Then
                e.Handled = False
            End If

            Return
        End If

        Return

    End Sub

    Friend Sub HideArchivedEntries()

        Dim filters As New ArrayList

        ' FilterByFlag is given by DoSearch to every live entry. filterFlag is therefore set
        ' before the search starts, here to -2 instead of a single flag bit.
        filterFlag = -2
        filters.Add(New FilterFnc(AddressOf FilterByFlag))

        DoSearch(filters)

    End Sub

    Private Sub lvMovies_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvMovies.SizeChanged
        If Not lvMovies Is Nothing AndAlso lvMovies.Columns.Count > 0 Then
            ' Keeps the single column as wide as the list control.
            lvMovies.Columns(0).Width = lvMovies.Width
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the list from the full index. Free records are skipped, and every other record is
    ''' stored again with AddIndex before filtering. A record must pass every delegate, and the loop
    ''' stops at the first one that rejects it. Passing records have their APData loaded by CheckAPD
    ''' and are listed unless they are virtual TV shows. An empty filter list lists every live,
    ''' non-virtual record.
    ''' </summary>
    Private Sub DoSearch(ByVal filters As ArrayList)

        Dim i, j As Integer
        Dim idxD As IDXData
        Dim sort As SortOrder
        Dim okToAdd As Boolean

        lvMovies.Items.Clear()
        decoding = True
        sort = lvMovies.Sorting
        ' Sorting is switched off while items are added and the saved order is restored
        ' afterwards, so each Add does not trigger a re-sort.
        lvMovies.Sorting = SortOrder.None
        ClearDisplay()
        Application.DoEvents()

        For i = 0 To index.Count - 1
            idxD = index(i)
            If idxD.status = IDXStatus.free Then Continue For
            okToAdd = True
            AddIndex(idxD, True)
            For j = 0 To filters.Count - 1
                Dim del As FilterFnc
                del = filters(j)
                If Not del(idxD) Then
                    okToAdd = False
                    Exit For
                End If
            Next
            If okToAdd Then
                CheckAPD(idxD, False)
                If Not idxD.apd.VirtualTVShow Then
                    AddLVItem(idxD, True)
                End If
            End If
        Next

        decoding = False
        lvMovies.Sorting = sort
        lvMovies.ListViewItemSorter = New ListViewItemComparer
        lvMovies.EndUpdate()
        ' decoding is already False here, so selecting the first item raises SelectedIndexChanged
        ' and shows that item's details.
        If lvMovies.Items.Count > 0 Then
            lvMovies.Items(0).Selected = True
            SendKeys.Send("{DOWN}")
        End If
        LogStatus(lvMovies.Items.Count & " items found.", EventLogEntryType.Information)

    End Sub

    Private Sub lvMovies_KeyDown(ByVal Sender As Object, ByVal e As KeyEventArgs) _
        Handles lvMovies.KeyDown

        ' Ctrl combinations are left to lvMovies_KeyUp, which handles filtering.
        If e.Modifiers = Keys.Control Then
            Return
        End If

        ' Any key other than a Ctrl combination marks the index dirty, even a key that changes
        ' nothing.
        IDXDirty = True

        If e.KeyCode = Keys.D Or e.KeyCode = Keys.Delete Then

            Dim lvi As ListViewItem
            Dim idx As IDXData
            Dim itemIdx As Integer
            Dim tag As Object

            ' Each selected entry is freed and its key rebuilt before being written into index at
            ' its own idxSub slot. itemIdx ends as the position of the last one removed, and is
            ' used for the reselection below.
            For Each lvi In lvMovies.SelectedItems
                itemIdx = lvi.Index
                tag = lvi.Tag
                idx = LVItoIDX(tag)
                lvi.Tag = tag
                idx.status = IDXStatus.free

                idx.key = UpdateIDXKey(idx)
                index(idx.idxSub) = idx
                ' The key holds fields separated by ff. Field 0 decides the follow-up: "1"
                ' means the entry is counted under the virtual TV show found from fields 6 and 7,
                ' and "2" means a series entry whose episodes go with it.
                Dim keyBits() As String = idx.key.Split(ff)
                If keyBits(0) = "1" Then
                    ' Deleting an episode lowers the TVEpisode count of its season record by one,
                    ' when that record exists (index not -1). The season's APData is first read
                    ' from brDB at apdOffset if it is not loaded.
                    Dim seasonIndex As Integer = GetVirtTVShowIndex(keyBits(6), keyBits(7))
                    If seasonIndex <> -1 Then
                        Dim idx2 As IDXData = index(seasonIndex)
                        If idx2.apd Is Nothing Then
                            'fix for one episode TV Shows
                            idx2.apd = New APData
                            idx2.apd.ReadAt(brDB, idx2.apdOffset, False)
                        End If
                        idx2.apd.TVEpisode -= 1
                        AddIndex(idx2, True)
                    End If
                ElseIf keyBits(0) = "2" Then
                    ' its look-up goes too, so a later import of its episodes makes the season anew
                    byShowIndex.Remove(keyBits(6) & ff & keyBits(7))
                    Dim i As Integer
                    ' Scans the entire index and frees every record that IsSeasonEpisode matches
                    ' to the deleted series, rebuilding each key.
                    For i = 0 To index.Count - 1
                        If IsSeasonEpisode(idx, index(i)) Then
                            Dim idx2 As IDXData = index(i)
                            idx2.status = IDXStatus.free
                            idx2.key = UpdateIDXKey(idx2)
                            AddIndex(idx2, True)
                        End If
                    Next
                End If
                lvMovies.Items.Remove(lvi)
            Next

            e.SuppressKeyPress = True
            ' After removal, the item that moved into the last deleted position is selected. If
            ' nothing sits there, the details panel is cleared instead.
            If lvMovies.Items.Count = 0 Then
                ClearDisplay()
            ElseIf itemIdx < lvMovies.Items.Count Then
                lvMovies.Items(itemIdx).Selected = True
            Else ' Must have deleted last entry
                ClearDisplay()
            End If
            Return
        ElseIf e.KeyCode = Keys.Space Then
            ' Space clears the selected entries' flags through ClearCompositeFlag, then moves down
            ' when only one entry is selected.
            ClearCompositeFlag(lvMovies)
            If lvMovies.SelectedItems.Count = 1 Then SendKeys.Send("{DOWN}")
        Else

            ' A flag key for 0 to 3 first clears the exclusive group. Every flag key then clears
            ' flag 3 and sets its own flag; for example, the key for flag 5 clears flag 3, sets
            ' flag 5 and leaves flags 0 to 2 alone. SuppressKeyPress stops the key from reaching
            ' the list as a typed character.
            Dim i As Integer
            For i = 0 To 7
                If e.KeyCode = flagKeys(i) Then
                    If i < 4 Then
                        ClearCompositeFlag(lvMovies)
                    End If
                    SetCompositeFlag(lvMovies, 3, 0)
                    SetCompositeFlag(lvMovies, i, 1)
                    e.SuppressKeyPress = True
                    If lvMovies.SelectedItems.Count = 1 Then SendKeys.Send("{DOWN}")
                    Return
                End If
            Next

        End If

        Return

    End Sub

    Private Sub lvMovies_ColumnClick(ByVal Sender As Object, ByVal e As ColumnClickEventArgs) _
        Handles lvMovies.ColumnClick

        ' Each click reverses the sort direction, whichever column is clicked, and a fresh
        ' comparer is installed before sorting.
        If sortDescending Then
            sortDescending = False
            lvMovies.Sorting = SortOrder.Ascending
        Else
            sortDescending = True
            lvMovies.Sorting = SortOrder.Descending
        End If

        lvMovies.ListViewItemSorter = New ListViewItemComparer
        lvMovies.BeginUpdate()
        lvMovies.Sort()
        lvMovies.EndUpdate()

    End Sub

    Private Sub lvMovies_Doubleclick(ByVal Sender As Object, ByVal e As EventArgs) Handles lvMovies.DoubleClick

        If lvMovies.SelectedItems.Count <> 1 Then Return
        Dim lvi As ListViewItem
        Dim idx As IDXData
        Dim p As Process
        Dim tag As Object

        lvi = lvMovies.SelectedItems(0)
        tag = lvi.Tag
        idx = LVItoIDX(tag)
        lvi.Tag = tag

        ' A key beginning with "2" marks a series entry, which opens the episode dialog instead of
        ' a player.
        If Not idx.key Is Nothing AndAlso idx.key.Substring(0, 1) = "2" Then

            Dim tvs As New TVSeries
            tvs.idx = idx
            tvs.ShowDialog()
            Dim i As Integer

            Dim flags As Byte
            ' After the dialog closes, the series flags are rebuilt from its episode list. The
            ' first of flags 0 to 3 for which GetCompositeFlag returns 1 becomes the single
            ' exclusive bit, and flags 4 to 7 are added by OR. For example, 1 for flags 2 and 5
            ' gives 4 Or 32 = 36.
            For i = 0 To 3
                If GetCompositeFlag(tvs.lvEpisodes, i, True) = 1 Then
                    flags = CByte(1 << i)
                    Exit For
                End If
            Next

            For i = 4 To 7
                If GetCompositeFlag(tvs.lvEpisodes, i, True) = 1 Then
                    flags = CByte(flags Or (1 << i))
                End If
            Next
            ' The flags are kept in both the index record and its APData, stored, and pushed back
            ' to the item's tag and icon.
            idx.flags = flags
            idx.apd.flags = flags
            idx.status = IDXStatus.dirty
            AddIndex(idx, True)
            lvMovies.SelectedItems(0).Tag = idx
            lvMovies.SelectedItems(0).ImageIndex = GetImageIndex(idx.flags)
            lvMovies.Invalidate(lvMovies.SelectedItems(0).Bounds)

        ElseIf idx.apd.Filename IsNot Nothing AndAlso moviePlayer <> "" Then
            If File.Exists(idx.apd.Filename) Then
                p = New Process
                p.StartInfo.FileName = moviePlayer
                ' The filename is wrapped in quotes so paths with spaces reach the player as one
                ' argument.
                p.StartInfo.Arguments = """" & idx.apd.Filename & """"
                p.Start()
            Else
                LogError("File " & idx.apd.Filename & " does not exist.")
            End If
        End If

    End Sub

    Friend Sub lvMovies_SelectedIndexChanged(ByVal Sender As Object, ByVal e As EventArgs) _
        Handles lvMovies.SelectedIndexChanged

        ' Ignored while a list rebuild is in progress or when nothing is selected; with a multiple
        ' selection, only the first item is shown.
        If decoding OrElse lvMovies.SelectedItems.Count = 0 Then Return
        ClearDisplay()
        Dim idx As IDXData
        Dim lvi As ListViewItem = lvMovies.SelectedItems(0)
        Dim tag As Object = lvi.Tag
        idx = LVItoIDX(tag)
        lvi.Tag = tag

        DecodeApd(idx.apd)

    End Sub

    Private Sub btnEnlarge_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles btnEnlarge.Click

        ' Opens a non-modal window showing the cover image now in the details panel.
        Dim ca As New CoverArt
        ca.pbCover.Image = pbCover.Image
        ca.Show()

    End Sub

    Private Sub EnableMenus()

        mnuSearch.Enabled = True
        mnuMLDroid.Enabled = True
        mnuCompact.Enabled = True
        mnuImportFile.Enabled = True
        mnuImportFolder.Enabled = True
        mnuPrint.Enabled = True
        mnuPrintPreview.Enabled = True
        mnuExport.Enabled = True
        mnuBackup.Enabled = True
        mnuArchive.Enabled = True
        mnuSave.Enabled = True
        mnuHideArchived.Enabled = True
        mnuValidate.Enabled = True

    End Sub

    Private Sub tbFilename_TextChanged(ByVal Sender As Object, ByVal e As EventArgs) _
        Handles tbFilename.TextChanged

        Dim idx As IDXData
        ' Edits to the filename box are written straight into the selected record, but not while
        ' DecodeApd is filling the panel or when several items are selected. CheckAPD runs first,
        ' so the record has APData to receive the filename.
        If Not decoding AndAlso lvMovies.SelectedItems.Count = 1 Then
            idx = lvMovies.SelectedItems(0).Tag
            CheckAPD(idx, True)
            idx.apd.Filename = tbFilename.Text
            idx.status = IDXStatus.dirty
            AddIndex(idx, True)
            lvMovies.Items(lvMovies.SelectedIndices(0)).Tag = idx
        End If

    End Sub

    Private Function ProcessArgs() As Boolean

        ' Element 0 is the program path, so parsing starts at 1. Every argument must start with
        ' "/", and the letter after it is matched in any case. /D and /K each take the next
        ' argument as their value, while other letters are accepted and ignored. For example, "/d
        ' C:\Lib\db" sets DBName.
        Dim args() As String = Environment.GetCommandLineArgs()
        Dim i As Integer

        For i = 1 To args.Length - 1
            If args(i).Length < 1 OrElse args(i).ToCharArray()(0) <> "/" Then
                LogError("Parameter " & args(i) & " not valid")
                Return False
            End If
            Select Case Char.ToUpper(args(i).ToCharArray()(1))
                Case "D"
                    If i < args.Length - 1 Then
                        i = i + 1
                        DBName = args(i)
                    Else
                        LogError("/D must be followed by the fully qualified path of the database.")
                        Return False
                    End If
                Case "K"
                    If i < args.Length - 1 Then
                        i = i + 1
                        parmFilterKind = args(i)
                    Else
                        LogError("/K must be followed by a valid kind (Movie, TV Show, ....")
                        Return False
                    End If
            End Select
        Next

        Return True

    End Function

    Private Sub lbStatus_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbStatus.MouseDoubleClick
        ' Copies every status line into the dialog, which is shown modally so the full history can
        ' be read.
        Dim sm As New StatusMessages
        Dim s As String

        For Each s In lbStatus.Items
            sm.lbStatus.Items.Add(s)
        Next
        sm.ShowDialog()
    End Sub

End Class
