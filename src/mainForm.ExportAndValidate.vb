' Exports the movie list, copies its files elsewhere, builds search filters, and checks the
' library for incomplete records and missing files. Export and backup both walk lvMovies, resolve
' each row to an index record with LVItoIDX, and expand virtual TV shows into their episodes with
' GetAllEpisodes and CheckAPD. Validation is a two-step round trip: mnuCreateValidation_Click
' writes a .lst file of records with missing fields, and mnuRefreshValidation_Click reads that
' file back, locating each file with FindFile before calling RefreshMovie. Under Option Compare
' Text, string comparisons with = and <> ignore case, so the ".xml" extension test also matches
' ".XML".
Option Compare Text
Option Explicit On

Imports System.IO
Imports iTunesLib
Imports System.Xml
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

#Region " Export TAB "

    ''' <summary>
    ''' Writes a tab file at fn: one header, then one row per list item. Each row is terminated by
    ''' WriteLine(" "), so it ends with a space. Any exception is logged rather than rethrown, and
    ''' the Finally block closes the writer even after a partial write.
    ''' </summary>
    Private Sub ExportTab(ByVal fn As String)

        Dim MyStringBuilder As StringBuilder = Nothing
        Dim sw As StreamWriter = Nothing
        ' Holds show names already written, keyed by name, so a show that appears under several
        ' list items is exported only once.
        Dim tvShows As New Collection
        Dim idx, idxp As IDXData

        Try
            sw = New StreamWriter(fn)

            ' MyStringBuilder starts as Nothing, so the code relies on CreateHeader to supply the
            ' builder before ToString is called. CreateLine is relied on the same way for each
            ' row.
            CreateHeader(MyStringBuilder)
            sw.WriteLine(MyStringBuilder.ToString)

            For Each lvi As ListViewItem In lvMovies.Items
                idx = LVItoIDX(lvi.Tag)

                If idx.apd.VirtualTVShow Then
                    ' With episodes exported, a virtual show row is replaced by one row per
                    ' episode, and Continue For skips the single-row write at the bottom.
                    If exportEpisodes Then
                        'avoid duplicate table entries for TV shows when exporting episodes
                        'so export virtual shows (shows with more than one resolution) once
                        ' for each show but export all (show records)

                        For Each i As Integer In GetAllEpisodes(idx)
                            idxp = index(i)
                            ' The record is stored back into index(i) after CheckAPD, so the index
                            ' holds the checked version.
                            CheckAPD(idxp, True)
                            index(i) = idxp
                            CreateLine(MyStringBuilder, idxp)
                            sw.Write(MyStringBuilder.ToString)
                            ' Field "19" adds eight True/False columns, one per bit of Flags from
                            ' bit 0 upward. For example, Flags = 5 gives True, False, True, then
                            ' five False columns.
                            If exportFields.Contains("19") Then
                                For ii As Integer = 0 To 7
                                    If (idxp.apd.Flags And 1 << ii) > 0 Then
                                        sw.Write("True" & tab)
                                    Else
                                        sw.Write("False" & tab)
                                    End If
                                Next
                            End If
                            sw.WriteLine(" ")
                        Next
                        Continue For
                    End If

                    ' Without episode export, a virtual show is deduplicated by its Title.
                    If idx.apd.Kind = tvShow Then
                        If tvShows.Contains(idx.apd.Title) Then
                            Continue For
                        End If

                        tvShows.Add(idx.apd.Title, idx.apd.Title)
                    End If
                Else
                    ' Non-virtual items are deduplicated by their TVShow name instead, and only
                    ' when episodes are not being exported, so each show collapses to its first
                    ' row.
                    If Not exportEpisodes Then
                        If idx.apd.Kind = tvShow Then
                            If tvShows.Contains(idx.apd.TVShow) Then
                                Continue For
                            End If

                            tvShows.Add(idx.apd.TVShow, idx.apd.TVShow)
                        End If
                    End If
                End If

                CreateLine(MyStringBuilder, idx)
                sw.Write(MyStringBuilder.ToString)
                If exportFields.Contains("19") Then
                    For i As Integer = 0 To 7
                        If (idx.apd.Flags And 1 << i) > 0 Then
                            sw.Write("True" & tab)
                        Else
                            sw.Write("False" & tab)
                        End If
                    Next
                End If
                sw.WriteLine(" ")
            Next

        Catch ex As Exception
            LogError("Failed writing to " & fn & ".  Error = " & ex.Message)

        Finally
            If sw IsNot Nothing Then
                sw.Close()
            End If
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Asks for an output file, remembers the folder and format choice, and dispatches on the
    ''' chosen extension. Only ".xml" goes to ExportXML; ".txt" and any other extension produce the
    ''' tab format.
    ''' </summary>
    Private Sub mnuExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExport.Click

        Dim F As New OpenFileDialog

        ' Nothing is exported until at least one field has been chosen in preferences.
        If exportFields.Count = 0 Then
            LogError("There are no fields defined.  Use preferences to select which fields to export.")
            Exit Sub
        End If

        F.AddExtension = True
        F.Multiselect = False
        F.DefaultExt = "txt"
        F.CheckFileExists = False
        If exportPath = "" Then
            F.InitialDirectory = DBPath
        Else
            F.InitialDirectory = exportPath
        End If
        F.Filter = "Tab file (*.txt)|*.txt|XML file (*.xml)|*.xml| All Files (*.*)|*.*"
        F.Title = "Export Selected Movies"
        ' Restores the last format choice: "TAB" selects filter 1, "XML" selects filter 2, and any
        ' other stored value selects All Files.
        If exportType <> "" Then
            Select Case exportType
                Case "TAB" : F.FilterIndex = 1
                Case "XML" : F.FilterIndex = 2
                Case Else : F.FilterIndex = 3
            End Select
        End If

        If F.ShowDialog = Windows.Forms.DialogResult.OK Then
            exportPath = System.IO.Path.GetDirectoryName(F.FileName)
            SaveSetting(sectionName, "ExportPath", exportPath)
            If F.FilterIndex = 1 Then
                SaveSetting(sectionName, "ExportType", "TAB")
                exportType = "TAB"
            ElseIf F.FilterIndex = 2 Then
                SaveSetting(sectionName, "ExportType", "XML")
                exportType = "XML"
            Else
                SaveSetting(sectionName, "ExportType", "ALL")
                exportType = "ALL"
            End If

            ' An existing file is deleted before export after the user confirms. If the delete
            ' fails or the user declines, the export stops here.
            If File.Exists(F.FileName) Then
                If MsgBox("File " & F.FileName & " already exists, overwrite it?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Try
                        File.Delete(F.FileName)

                    Catch ex As Exception
                        LogError("Could not delete " & F.FileName & ".  Export canceled.")
                        Exit Sub
                    End Try
                Else
                    LogStatus("Export canceled.", EventLogEntryType.Information)
                    Exit Sub
                End If
            End If

            If System.IO.Path.GetExtension(F.FileName) = ".xml" Then
                ExportXML(F.FileName)
            Else
                ExportTab(F.FileName)
            End If

            LogStatus("Export complete.", EventLogEntryType.Information)
        End If


    End Sub

    ''' <summary>
    ''' Copies, or archives when archive is True, the files behind every row in lvMovies into a
    ''' folder the user picks. defaultPath is ByRef, so a new folder choice updates the caller's
    ''' backupPath or archivePath field and is also saved under regName.
    ''' </summary>
    Private Sub BackupArchive(ByRef defaultPath As String, ByVal regName As String, ByVal archive As Boolean)

        Dim Fb As New FolderBrowserDialog
        Dim prefix As String
        Dim idx, idxp As IDXData
        Dim i As Integer
        Dim lvi As ListViewItem
        Dim tvShows As Collection

        ' Asks for confirmation only when there are 51 or more rows; 50 or fewer start without
        ' asking.
        If lvMovies.Items.Count > 50 Then
            If MsgBox("More than 50 items to archive, continue?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        Fb.ShowNewFolderButton = True
        Fb.Description = "Select a location where the selected files will be copied."
        Fb.SelectedPath = defaultPath
        Fb.RootFolder = Environment.SpecialFolder.MyComputer
        If Fb.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        If defaultPath <> Fb.SelectedPath Then
            defaultPath = Fb.SelectedPath
            SaveSetting(sectionName, regName, defaultPath)
        End If

        ' Every destination path handed to BackupFile is built on this prefix, the chosen folder
        ' plus a trailing backslash.
        prefix = Fb.SelectedPath & "\"

        mnuCancel.Visible = True
        cancel = False
        Try
            For Each lvi In lvMovies.Items
                ' DoEvents lets the UI process clicks between items, so the cancel flag can change
                ' during the loop. The flag is checked before each item.
                Application.DoEvents()
                If cancel Then
                    Exit For
                End If

                idx = LVItoIDX(lvi.Tag)
                If idx.apd Is Nothing Then
                    LogError("Item " & lvi.Text.Trim & " doesn't contain filename information.  It won't be copied.")
                Else
                    ' Records with no Filename are skipped silently; only a missing apd is logged.
                    If idx.apd.Filename IsNot Nothing Then
                        ' A virtual show has no single file, so each of its episodes is checked
                        ' and copied individually.
                        If idx.apd.VirtualTVShow Then
                            tvShows = GetAllEpisodes(idx)
                            For Each i In tvShows
                                idxp = index(i)
                                CheckAPD(idxp, True)
                                BackupFile(idxp, prefix, archive)
                            Next
                        Else
                            BackupFile(idx, prefix, archive)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            LogError("Copy failed: " & ex.Message & ex.StackTrace)
        Finally
            ' Hides the Cancel menu and clears the flag whether the loop ended normally, was
            ' cancelled, or failed.
            mnuCancel.Visible = False
            cancel = False
        End Try

        Text = "MovieLibrary - " & DisplayDBName
        LogStatus("Operation complete.", EventLogEntryType.Information)
    End Sub

    Private Sub mnuBackup_Click(sender As System.Object, e As System.EventArgs) Handles mnuBackup.Click
        BackupArchive(backupPath, "backupPath", False)
    End Sub

    Private Sub mnuArchive_Click(sender As System.Object, e As System.EventArgs) Handles mnuArchive.Click
        ' unattended stays True after the archive finishes. The menu then reads Run Attended and
        ' toggles it back.
        unattended = True
        mnuRunUnattended.Text = "Run Attended"
        BackupArchive(archivePath, "archivePath", True)
    End Sub

    ''' <summary>
    ''' Turns the Search dialog's inputs into a list of filter delegates, storing each criterion in
    ''' a form field for its filter to read. If no filter was chosen, the full list is reloaded with
    ''' FillLV; otherwise DoSearch applies the filters.
    ''' </summary>
    Private Sub mnuSearch_Click(sender As System.Object, e As System.EventArgs) Handles mnuSearch.Click

        Dim t As String
        Dim i As Integer
        Dim searchForm As New Search
        Dim fa As New ArrayList

        If searchForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If searchForm.tbTitle.Text <> "" Then
                ' Text criteria are lowercased here, so the filters compare against a lowercase
                ' value.
                filterTitle = searchForm.tbTitle.Text.ToLower
                fa.Add(New FilterFnc(AddressOf FilterByTitle))
            End If

            If searchForm.tbActor.Text <> "" Then
                filterActor = searchForm.tbActor.Text.ToLower
                fa.Add(New FilterFnc(AddressOf FilterByActor))
            End If

            If searchForm.tbDirector.Text <> "" Then
                filterDirector = searchForm.tbDirector.Text.ToLower
                fa.Add(New FilterFnc(AddressOf FilterByDirector))
            End If

            If searchForm.tbStartYear.Text <> "" Then
                filterYearStart = CInt(searchForm.tbStartYear.Text)
                ' A blank end year makes the range a single year; a start of 1999 alone searches
                ' 1999 to 1999.
                If searchForm.tbEndYear.Text = "" Then
                    filterYearEnd = filterYearStart
                Else
                    filterYearEnd = CInt(searchForm.tbEndYear.Text)
                End If
                fa.Add(New FilterFnc(AddressOf FilterByYear))

            End If

            ' Flag list positions 3 to 6 map directly to bits 0 to 3, and positions above 6 are
            ' looked up by item text through GetFlagIndex. Positions 1 and 2 store the special
            ' values 0 and -1. With no flag selection, hideArchived adds a filter with -2.
            If searchForm.lbFlags.SelectedIndex >= 3 Then
                If searchForm.lbFlags.SelectedIndex > 6 Then
                    i = GetFlagIndex(searchForm.lbFlags.SelectedItem)
                    If i <> -1 Then
                        filterFlag = (1 << CInt(i))
                        fa.Add(New FilterFnc(AddressOf FilterByFlag))
                    End If
                Else
                    ' Subtraction binds tighter than << in VB, so this is 1 << (index - 3);
                    ' position 4 gives 1 << 1 = 2.
                    filterFlag = (1 << searchForm.lbFlags.SelectedIndex - 3)
                    fa.Add(New FilterFnc(AddressOf FilterByFlag))
                End If
            ElseIf searchForm.lbFlags.SelectedIndex = 1 Then
                filterFlag = 0
                fa.Add(New FilterFnc(AddressOf FilterByFlag))
            ElseIf searchForm.lbFlags.SelectedIndex = 2 Then
                filterFlag = -1
                fa.Add(New FilterFnc(AddressOf FilterByFlag))
            ElseIf hideArchived Then
                filterFlag = -2
                fa.Add(New FilterFnc(AddressOf FilterByFlag))
            End If

            If searchForm.lbGenre.SelectedItem <> "*All*" Then
                ' The genre array is resized to exactly the number of selected genres before it is
                ' refilled.
                ReDim Preserve filterGenres(searchForm.lbGenre.SelectedItems.Count - 1)
                i = 0
                For Each t In searchForm.lbGenre.SelectedItems
                    filterGenres(i) = t.Trim
                    i += 1
                Next
                fa.Add(New FilterFnc(AddressOf FilterByGenre))
            End If

            If searchForm.cmbKind.SelectedIndex <> -1 Then
                filterKind = CStr(searchForm.cmbKind.SelectedItem)
                fa.Add(New FilterFnc(AddressOf FilterByKind))
            End If

            If fa.Count = 0 Then
                FillLV()
            Else
                DoSearch(fa)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes a .lst validation file with one line per record that has missing values: filename,
    ''' key and the missing field names, separated by vertical tabs. Records with missing values but
    ''' no filename cannot be written this way, so they are listed in lvMovies instead.
    ''' </summary>
    Private Sub mnuCreateValidation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreateValidation.Click

        Dim F As New OpenFileDialog
        Dim missing As Collection
        Dim idx As IDXData
        Dim missingLine As StringBuilder
        Dim sw As StreamWriter

        F.AddExtension = True
        F.Multiselect = False
        F.DefaultExt = "lst"
        F.CheckFileExists = False
        F.InitialDirectory = DBPath
        F.Filter = "Validation file (*.lst)|*.lst|All Files (*.*)|*.*"
        F.Title = "Create list of files with incomplete information"

        If F.ShowDialog = Windows.Forms.DialogResult.OK Then
            If File.Exists(F.FileName) Then
                If MsgBox("File " & F.FileName & " already exists, overwrite it?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Try
                        File.Delete(F.FileName)
                    Catch ex2 As Exception
                        LogError("Could not delete " & F.FileName & ".  Validation file not created.")
                        Exit Sub
                    End Try
                Else
                    LogStatus("Validation file not created.", EventLogEntryType.Information)
                    Exit Sub
                End If
            End If

            Try
                sw = New StreamWriter(F.FileName)
            Catch ex2 As Exception
                LogError("Could not create " & F.FileName & ".  Validation file not created.")
                Exit Sub
            End Try

            ' The list is cleared so it afterwards shows only records that have no filename.
            lvMovies.Items.Clear()

            For i As Integer = 0 To index.Count - 1
                idx = index(i)
                CheckAPD(idx, True)

                ' Keys whose first character is 2 are skipped, as are free index slots.
                If idx.key.Substring(0, 1) <> 2 Then
                    If idx.status <> IDXStatus.free Then
                        missing = CheckValues(idx.apd)
                        If missing.Count > 0 Then
                            If idx.apd.Filename = "" Then
                                AddLVItem(idx, False)
                            Else
                                missingLine = New StringBuilder
                                ' Joins the names with ", " and then removes the final separator;
                                ' missing entries 1 and 4 become "badFieldNames(1),
                                ' badFieldNames(4)".
                                For Each s As Integer In missing
                                    missingLine.Append(badFieldNames(s) & ", ")
                                Next
                                If missingLine.Length > 2 Then
                                    missingLine.Remove(missingLine.Length - 2, 2)
                                End If
                                sw.WriteLine(idx.apd.Filename & vbVerticalTab & idx.key & vbVerticalTab & missingLine.ToString)
                            End If
                        End If
                    End If
                End If
            Next

            sw.Close()
            ' Leaves the no-filename records on screen for the user, otherwise restores the normal
            ' list.
            If lvMovies.Items.Count > 0 Then
                LogError("The listed movies did not have a value for filename.")
            Else
                FillLV()
            End If
            LogStatus("Validation file created.", EventLogEntryType.Information)
        End If

    End Sub

    ''' <summary>
    ''' Checks every index record's file location. Drive M: and L: paths are rewritten to K:, and
    ''' missing files are looked for under K:\Archived, with the record marked dirty and re-added
    ''' through AddIndex when changed. An exception ends the whole pass and is only logged.
    ''' </summary>
    Private Sub mnuValidateLocations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuValidateLocations.Click

        Dim idx As IDXData
        Dim newFilename As String
        Dim archiveName As String

        Try
            For i As Integer = 0 To index.Count - 1
                idx = index(i)
                CheckAPD(idx, True)
                If idx.displayName Is Nothing Then
                    LogStatus("IDX #" & i & " has no display name", EventLogEntryType.Information)
                    Continue For
                End If

                If idx.apd Is Nothing Then
                    LogStatus("No APD for " & idx.displayName, EventLogEntryType.Information)
                    Continue For
                End If

                ' Filenames shorter than three characters are treated as absent.
                If idx.apd.Filename Is Nothing OrElse idx.apd.Filename.Length < 3 Then
                    LogStatus("No filename for " & idx.displayName, EventLogEntryType.Information)
                    Continue For
                End If
                newFilename = NormalizeFileName(idx.apd, autoITunes)
                ' Keys whose first character is 2 and free slots are left unchanged, the same as
                ' when the validation file is created.
                If idx.key.Substring(0, 1) <> 2 Then
                    If idx.status <> IDXStatus.free Then
                        ' Only the drive letter is replaced, keeping the rest of the path. The
                        ' File.Exists check below still tests newFilename.
                        If newFilename.StartsWith("M:", StringComparison.CurrentCultureIgnoreCase) OrElse _
                            newFilename.StartsWith("L:", StringComparison.CurrentCultureIgnoreCase) Then
                            idx.apd.Filename = "K:" & newFilename.Substring(2)
                            idx.status = IDXStatus.dirty
                            AddIndex(idx, True)
                        End If
                        If Not File.Exists(newFilename) Then
                            ' Each known root is cut off by its own length and the rest is placed
                            ' under K:\Archived; D:\Movies is 9 characters, so
                            ' "D:\Movies\Film\a.mkv" becomes "K:\Archived\Film\a.mkv". The two
                            ' network-share roots are cut at 23 and 25 characters.
                            If newFilename.StartsWith("\\nasbox.example\Movies", StringComparison.CurrentCultureIgnoreCase) Then
                                archiveName = "K:\Archived" & newFilename.Substring(23)
                            ElseIf newFilename.StartsWith("\\nasbox.example\TV Shows", StringComparison.CurrentCultureIgnoreCase) Then
                                archiveName = "K:\Archived" & newFilename.Substring(25)
                            ElseIf newFilename.StartsWith("D:\Movies", StringComparison.CurrentCultureIgnoreCase) Then
                                archiveName = "K:\Archived" & newFilename.Substring(9)
                            Else
                                LogStatus(newFilename & " doesn't exist for " & idx.displayName, EventLogEntryType.Information)
                                Continue For
                            End If
                            If File.Exists(archiveName) Then
                                idx.apd.Filename = archiveName
                                idx.status = IDXStatus.dirty
                                AddIndex(idx, True)
                            Else
                                LogStatus("Couldn't find file for " & idx.displayName, EventLogEntryType.Information)
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            LogStatus("Failed with " & ex.Message, EventLogEntryType.Information)
        End Try

        LogStatus("Validation complete", EventLogEntryType.Information)
    End Sub

    ''' <summary>
    ''' Toggles unattended mode. The menu text always names the mode a click would switch to.
    ''' </summary>
    Private Sub mnuRunUnattended_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRunUnattended.Click
        If unattended Then
            mnuRunUnattended.Text = "Run Unattended"
            unattended = False
        Else
            mnuRunUnattended.Text = "Run Attended"
            unattended = True
        End If
    End Sub


    ''' <summary>
    ''' Replaces path-unsafe characters in a name: ':' becomes '-', and '\' and '/' become a space,
    ''' so "Alien: Resurrection" turns into "Alien- Resurrection". Nothing, or a string needing no
    ''' change, is returned unchanged.
    ''' </summary>
    Private Function ReplaceDirCharacters(ByVal s As String) As String
        Dim c() As Char
        Dim changed As Boolean

        If s IsNot Nothing Then
            c = s.ToCharArray
            For i As Integer = 0 To c.Length - 1
                If c(i) = ":"c Then
                    c(i) = "-"c
                    changed = True
                ElseIf c(i) = "\"c OrElse c(i) = "/"c Then
                    c(i) = " "c
                    changed = True
                End If
            Next
            If changed Then
                Return New String(c)
            End If
        End If
        Return s
    End Function

    ''' <summary>
    ''' Searches findFilesDir and all of its subfolders for files whose names start with the cleaned
    ''' base name of s. It returns a full path only when exactly one file matches; no match, several
    ''' matches, or an empty findFilesDir return Nothing.
    ''' </summary>
    Private Function FindFile(ByVal s As String) As String

        Dim d As DirectoryInfo
        Dim f() As FileInfo
        Dim searchFor As String

        If findFilesDir <> "" Then
            d = New DirectoryInfo(findFilesDir)
            searchFor = ReplaceDirCharacters(Path.GetFileNameWithoutExtension(s))
            f = d.GetFiles(searchFor & "*.*", SearchOption.AllDirectories)
            If f.Length = 1 Then
                ' A single match whose name differs from s is accepted without asking in
                ' unattended or answer-yes mode and is logged. Otherwise the user decides, and
                ' answering No returns Nothing.
                If Path.GetFileName(f(0).Name) <> Path.GetFileName(s) Then
                    If unattended OrElse answerYesOnErrors Then
                        LogError(s & " does not match file " & f(0).Name & " but was added anyway.")
                    Else
                        If MsgBox("Does " & s & " match file " & f(0).Name & "?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                            Return Nothing
                        End If
                    End If

                End If
                Return f(0).FullName
            Else
                Return Nothing
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Reads a validation file produced by mnuCreateValidation_Click. Each entry is refreshed from
    ''' its file, and entries whose file cannot be found are listed in lvMovies. The refreshing flag
    ''' is True only while the lines are processed.
    ''' </summary>
    Private Sub mnuRefreshValidation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefreshValidation.Click

        Dim F As New OpenFileDialog
        Dim fD As New FolderBrowserDialog
        Dim sr As StreamReader
        Dim s() As String
        Dim idx As Integer
        Dim idx2 As IDXData
        Dim filename As String
        Dim nextIndex As String

        F.AddExtension = True
        F.Multiselect = False
        F.DefaultExt = "lst"
        F.CheckFileExists = True
        F.InitialDirectory = DBPath
        F.Filter = "Validation file (*.lst)|*.lst|All Files (*.*)|*.*"
        F.Title = "List of files to refresh"

        If F.ShowDialog = Windows.Forms.DialogResult.OK Then
            fD.Description = "Select Root Directory for finding files"
            If fD.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            ' FindFile reads this root for every line whose stored path no longer exists.
            findFilesDir = fD.SelectedPath
            Try
                sr = New StreamReader(F.FileName)
            Catch ex As Exception
                LogError("Could not open " & F.FileName & ".")
                Exit Sub
            End Try
            refreshing = True

            nextIndex = sr.ReadLine()
            lvMovies.Items.Clear()

            ' ReadLine returns Nothing at end of file, and VB compares Nothing equal to "", so the
            ' loop stops at end of file or at the first blank line.
            Do While nextIndex <> ""
                ' The first field is the file path and the second is the index key, matching the
                ' order mnuCreateValidation_Click writes.
                s = nextIndex.Split(vbVerticalTab)
                Me.Text = "Refreshing " & s(0)
                Application.DoEvents()
                ' -1 means the key is no longer in the index, so the line is only logged.
                idx = IdxContainsKey(s(1), False)
                If idx = -1 Then
                    LogStatus("Line for file " & s(0) & " contains invalid key " & s(1), EventLogEntryType.Information)
                Else
                    idx2 = index.Item(idx)
                    If Not File.Exists(s(0)) Then
                        filename = FindFile(s(0))
                    Else
                        filename = s(0)
                    End If

                    ' An empty result from FindFile means the file was not found, so the record is
                    ' listed for the user instead of refreshed.
                    If filename <> "" Then
                        RefreshMovie(filename, s(1))
                    Else
                        AddLVItem(idx2, False)
                    End If
                End If

                nextIndex = sr.ReadLine()
            Loop

            refreshing = False
            sr.Close()

            ' Any rows left in the list are the files that could not be located; otherwise the
            ' normal list is restored.
            If lvMovies.Items.Count > 0 Then
                LogError("Listed movies could not be found.")
            Else
                FillLV()
            End If
            LogStatus("Refresh complete.", EventLogEntryType.Information)

            Me.Text = "MovieLibrary - " & DisplayDBName
        End If

    End Sub


End Class
