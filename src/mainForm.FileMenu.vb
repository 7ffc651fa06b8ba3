' Option Compare Text makes every string comparison here ignore case, so ".MP4" matches ".mp4" and
' "" tests do too. The File menu of the main form creates, opens, closes and compacts the movie
' database, imports movie files one by one or by whole folders, prints the listing, and builds XML
' and tab-separated export output. The handlers share the open database streams fsDB, brDB and
' bwDB, the names DBName and IDXName, the in-memory index, and the flags loadComplete, dontSave,
' IDXDirty and cancel. Switching to another file always follows one order: wait for loadComplete,
' call SaveDatabase, close the writer, reader and stream, clear the display, then fill the new
' data, either directly or through ReadDatabase on the tFill thread. The export helpers write a
' field only when its number is in exportFields.
Option Compare Text

Imports System.Collections.Generic
Imports System.Data
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports iTunesLib
Imports System.Xml
Imports System.Security.AccessControl
Imports System.Drawing.Printing

Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

    Private Sub mainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
      ' The loader gets one second to finish before being aborted, before the streams it reads
      ' are saved and closed. A load still unfinished at FormClosing keeps dontSave set.
      If (tFill IsNot Nothing) Then                                                               'Defend against running thread
        If (tFill.IsAlive) Then
          Thread.Sleep(1000)
          tFill.Abort()
        End If
      End If
      ' The save runs only when a database is named and dontSave is clear. The writer, reader and
      ' stream are closed in that order, so the writer can flush into a stream that is still open.
      If (DBName IsNot Nothing) AndAlso (Not dontSave) Then Call SaveDatabase()                   'Save the database and flush buffers 
      If (Not bwDB Is Nothing) Then bwDB.Close()
      If (Not brDB Is Nothing) Then brDB.Close()
      If (Not fsDB Is Nothing) Then fsDB.Close()
      ' The bounds are stored only in the Normal state, so a maximized or minimized window leaves
      ' the last normal size and position in the settings for the next start.
      If (Me.WindowState = FormWindowState.Normal) Then                                           'Save form position and size
        SaveSetting(sectionName, "Height", Me.Height.ToString)
        SaveSetting(sectionName, "Width", Me.Width.ToString)
        SaveSetting(sectionName, "Top", Me.Top.ToString)
        SaveSetting(sectionName, "Left", Me.Left.ToString)
      End If
    End Sub

    ''' <summary>
    ''' Creates an empty database file at a path the user picks and makes it the current database.
    ''' CheckFileExists is False, so the dialog accepts a name that does not exist yet.
    ''' </summary>
    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click
      Dim ofDialog As New OpenFileDialog
      Dim diskMark As Byte
      Dim z As Integer

      ofDialog.AddExtension = True
      ofDialog.Multiselect = False
      ofDialog.DefaultExt = "mxa"
      ofDialog.CheckFileExists = False
      ofDialog.InitialDirectory = DBPath
      ofDialog.Filter = "Movie Database (*.mxa)|*.mxa|All Files (*.*)|*.*"
      ofDialog.Title = "Create Movie Database"

      If (ofDialog.ShowDialog() = DialogResult.OK) Then
        ' z starts at 0 and counts one-second sleeps. The loop sleeps at z = 0 through 10 and
        ' gives up when it sees z = 11, so it waits about 11 seconds at most. mnuOpen_Click clears
        ' loadComplete before it starts the loader thread.
        While (Not loadComplete)                                          'Wait until any outstanding load finishes
          If (z > 10) Then
            LogError("Load never completed.  New database not created.")
            Exit Sub
          Else
            Thread.Sleep(1000)
            z = z + 1
          End If
        End While
        ' The current database is saved before its streams close, because the new file replaces
        ' them. They close only after the checks below, so a No or a failed delete keeps it open.
        SaveDatabase()
        ' The user's No, or a failed delete, leaves the current database open, because its streams
        ' are closed only further down.
        If (System.IO.File.Exists(ofDialog.FileName)) Then                'Existing file.  Delete it
          If (MsgBox("File " & ofDialog.FileName & " already exists.  Delete it?", MsgBoxStyle.YesNo) = MsgBoxResult.No) Then
            Exit Sub
          End If
          Try
            System.IO.File.Delete(ofDialog.FileName)
          Catch ex As Exception
            LogError("Could not delete " & ofDialog.FileName & ".  Error = " & ex.Message)
            Exit Sub
          End Try
        End If
        ' The index file sits beside the database under the same base name. For example,
        ' C:\Movies\lib.mxa gives C:\Movies\lib.idx. Any old index under that name is removed so
        ' it cannot be paired with the new, empty database.
        IDXName = Path.GetDirectoryName(ofDialog.FileName) & "\" & Path.GetFileNameWithoutExtension(ofDialog.FileName) & ".idx"
        If (System.IO.File.Exists(IDXName)) Then                          'Existing file.  Delete it
          Try
            System.IO.File.Delete(IDXName)
          Catch ex As Exception
            LogError("Could not delete " & IDXName & ".  Error = " & ex.Message)
            Exit Sub
          End Try
        End If
        If (Not bwDB Is Nothing) Then bwDB.Close()
        If (Not brDB Is Nothing) Then brDB.Close()
        If (Not fsDB Is Nothing) Then fsDB.Close()
        Try                                                               'Create empty file for new database
          ' CreateNew throws if the file exists, which the deletes above prevent. The reader and
          ' writer wrap the same FileStream, so they share one file position.
          fsDB = New IO.FileStream(ofDialog.FileName, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite)
          brDB = New IO.BinaryReader(fsDB)
          bwDB = New IO.BinaryWriter(fsDB)
          ' DBVersion is an Integer, so the header is Int32 version, Int32 count and one byte.
          ' diskMark is still 0, so a new file is 9 bytes.
          bwDB.Write(DBVersion)                                           'File format version
          ' z is reused from the wait loop. It must be reset because its value is written as the
          ' movie count.
          z = 0
          bwDB.Write(z)                                                   'Number of movies in the database
          bwDB.Write(diskMark)                                            'Mark the file closed
        Catch ex As Exception
          LogError("Could not create empty database " & ofDialog.FileName & ".  Error = " & ex.Message)
          Exit Sub
        End Try
        decoding = True
        lvMovies.Items.Clear()
        Call ClearDisplay()
        decoding = False
        ' Every in-memory structure is replaced, so nothing from the previous database survives.
        ' Clearing dontSave lets FormClosed and the next switch save the new file.
        database = New MovieDatabase(100)
        index = New ArrayList
        byKey = New Hashtable
        byShowIndex = New Hashtable
        dontSave = False
        DBName = ofDialog.FileName
        ' The title bar shows only the file name, for example "lib.mxa" for C:\Movies\lib.mxa. A
        ' name with no backslash is shown whole.
        z = DBName.LastIndexOf("\"c)
        If (z <> -1) Then
          DisplayDBName = DBName.Substring(z + 1)
        Else
          DisplayDBName = DBName
        End If
        ' DBName and DBPath are kept in the settings. DBPath ends with a backslash and becomes the
        ' starting folder of the next New or Open dialog.
        SaveSetting(sectionName, "DBName", DBName)
        DBPath = Path.GetDirectoryName(DBName) & "\"
        SaveSetting(sectionName, "DBPath", DBPath)
        EnableMenus()
        Me.Text = "MovieLibrary - " & DisplayDBName
      End If
    End Sub

    ''' <summary>
    ''' Opens an existing database. It saves and closes the current one, then starts ReadDatabase on
    ''' a separate thread held in tFill.
    ''' </summary>
    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
      Dim ofDialog As New OpenFileDialog
      Dim z As Integer

      ofDialog.AddExtension = True
      ofDialog.Multiselect = False
      ofDialog.DefaultExt = "mxa"
      ofDialog.CheckFileExists = True
      ofDialog.InitialDirectory = DBPath
      ofDialog.Filter = "Movie Database (*.mxa)|*.mxa|All Files (*.*)|*.*"
      ofDialog.Title = "Open Movie File"

      If (ofDialog.ShowDialog() = DialogResult.OK) Then
        While (Not loadComplete)                                          'Wait until any outstanding load finishes
          If (z > 10) Then
            LogError("Load never completed.  New database not opened.")
            Exit Sub
          Else
            Thread.Sleep(1000)
            z = z + 1
          End If
        End While
        SaveDatabase()
        If (Not bwDB Is Nothing) Then bwDB.Close()
        If (Not brDB Is Nothing) Then brDB.Close()
        If (Not fsDB Is Nothing) Then fsDB.Close()
        decoding = True
        lvMovies.Items.Clear()
        Call ClearDisplay()
        ' DoEvents lets the emptied list and display repaint before the load thread starts.
        Application.DoEvents()
        decoding = False
        DBName = ofDialog.FileName
        IDXName = Path.GetDirectoryName(DBName) & "\" & Path.GetFileNameWithoutExtension(DBName) & ".idx"
        z = DBName.LastIndexOf("\"c)
        If (z <> -1) Then
          DisplayDBName = DBName.Substring(z + 1)
        Else
          DisplayDBName = DBName
        End If
        ' loadComplete is cleared before the thread starts. This makes a later New, Open or close
        ' wait for this load or deal with it.
        loadComplete = False
        tFill = New Thread(AddressOf ReadDatabase)
        ' The apartment state can only be set before Start, so this line must stay ahead of
        ' tFill.Start.
        tFill.SetApartmentState(ApartmentState.STA)
        tFill.Start()
        SaveSetting(sectionName, "DBName", DBName)
        DBPath = Path.GetDirectoryName(DBName) & "\"
        SaveSetting(sectionName, "DBPath", DBPath)
        EnableMenus()
      End If
    End Sub

    ''' <summary>
    ''' Rewrites the database without its free areas into a temporary file. It then swaps that file
    ''' in for the current one, keeping the current file as ".old", writes a fresh index file and
    ''' reloads everything. A failure at any step logs an error and stops before the later steps.
    ''' </summary>
    Private Sub mnuCompact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCompact.Click
      ' GetTempFileName creates an empty file on disk, which is why FileMode.Open below succeeds.
      Dim t As String = System.IO.Path.GetTempFileName()
      Dim bwTemp As BinaryWriter
      Dim fsTemp As FileStream
      Dim z As Integer
      Dim idx As IDXData
      Dim idxTemp As ArrayList        'Temporary ID index
      Dim oldDBName As String
      Dim swIndex As StreamWriter

      idxTemp = New ArrayList
      LogStatus("Compact starting.", EventLogEntryType.Information)
      Call ClearDisplay()
      lvMovies.Items.Clear()
      Application.DoEvents()
      IDXDirty = True
      Try
        fsTemp = New FileStream(t, FileMode.Open)
        bwTemp = New BinaryWriter(fsTemp)
      Catch ex As Exception
        LogError("Could not create temporary file.  Compact aborted.")
        Exit Sub
      End Try
      Try
        bwTemp.Write(DBVersion)                                             'File format version
        ' index.Count is written only to reserve the four-byte count field. The real count of kept
        ' records replaces it once the loop has finished.
        bwTemp.Write(index.Count)                                           'Temporary number of movies in the database
        ' The loop walks the index from last to first, so the new file and idxTemp hold the kept
        ' records in reverse order. For example, with entries 0, 1 and 2 where entry 1 is free,
        ' entry 2 is written first and becomes idxTemp(0), and entry 0 becomes idxTemp(1).
        For z = index.Count - 1 To 0 Step -1                                'Move from top to bottom
          idx = index(z)
          If (idx.status <> IDXStatus.free) Then                            'Skip free areas
            ' CheckAPD with True is called before Write, so the record's data is present when it
            ' is copied.
            Call CheckAPD(idx, True)
            idx.apd.Write(bwTemp)                                           'Copy
            idx.apdOffset = idx.apd.offset                                  'Adjust offset pointing to APD
            idx.apdLength = GetSizeOfAPD(idx.apd)
            idx.key = UpdateIDXKey(idx)
            ' Add returns the position of the new entry. The entry is then stored again at that
            ' position so the stored value carries its own idxSub, which matters if IDXData is a
            ' value type that Add copies.
            idx.idxSub = idxTemp.Add(idx)
            idxTemp.Item(idx.idxSub) = idx
          End If
        Next

        ' Offset 4 is the count field that follows the Int32 version. After the count is patched,
        ' the writer goes back to the end to append the closing byte 0, the same mark a new file
        ' gets.
        bwTemp.Seek(4, SeekOrigin.Begin)                                    'Number of movies written
        bwTemp.Write(idxTemp.Count)
        bwTemp.Seek(0, SeekOrigin.End)
        bwTemp.Write(CByte(0))                                              'Mark database closed
        bwTemp.Close()                                                      'Commit all buffers
        fsTemp.Close()
      Catch ex As Exception
        ' On failure the temporary file is closed and deleted, and the current database stays open
        ' and unchanged. The Finally block still runs after the Exit Sub.
        Try
          fsTemp.Close()                                                    'Let go of the file, or it can't be deleted
          If (File.Exists(t)) Then File.Delete(t)
        Catch ex2 As Exception
        End Try
        LogError("Failed creating new database.  Error = " & ex.Message & ex.StackTrace)
        Exit Sub
      Finally
        If (bwTemp IsNot Nothing) Then bwTemp.Close()
        If (fsTemp IsNot Nothing) Then fsTemp.Close()
      End Try
      Try
        ' The new file takes the current file's access list. This is read before the live streams
        ' are closed.
        Dim fsr As FileSecurity = File.GetAccessControl(DBName)           'Get access control list for current file
        File.SetAccessControl(t, fsr)                                     'Copy to the new file
      Catch ex As Exception
        LogStatus("Could not copy the access list of " & DBName & ".  Error = " & ex.Message)
      End Try
      ' The live streams must be closed before the files can be renamed. The backup name keeps the
      ' extension, so lib.mxa becomes lib.mxa.old. An older backup is deleted first because
      ' File.Move fails when the target exists.
      Try
        brDB.Close()
        bwDB.Close()
        fsDB.Close()
        oldDBName = System.IO.Path.GetDirectoryName(DBName) & "\" & System.IO.Path.GetFileName(DBName) & ".old"
        If (System.IO.File.Exists(oldDBName)) Then System.IO.File.Delete(oldDBName)
        System.IO.File.Move(DBName, oldDBName)
        System.IO.File.Move(t, DBName)
      Catch ex As Exception
        LogError("Failed renaming temporary file " & t & " to " & DBName)
        Exit Sub
      End Try
      Try
        ' The same backup scheme applies to the index: lib.idx becomes lib.idx.old. The new index
        ' holds one key per line, in idxTemp order.
        If (File.Exists(IDXName & ".old")) Then File.Delete(IDXName & ".old")   'remove "old" file
        If (File.Exists(IDXName)) Then File.Move(IDXName, IDXName & ".old")     'Save the old index file 
        swIndex = New StreamWriter(IDXName)
        For Each idx In idxTemp                                           'Save new index file
          swIndex.WriteLine(idx.key)
        Next
        swIndex.Close()
      Catch ex As Exception
        LogError("Failed writing out index file.  Restore .old and rebuild index.  Error = " & ex.Message & ex.StackTrace)
        Exit Sub
      End Try
      ' ReadDatabase runs here on the interface thread and finishes before the method returns,
      ' unlike in mnuOpen_Click.
      Call ReadDatabase()                                                 'Recreate the database (and index)
      LogStatus("Compact complete.", EventLogEntryType.Information)
    End Sub

    ''' <summary>
    ''' Imports one or more chosen movie files into the open database through AddMovie. A database
    ''' must be open or created first.
    ''' </summary>
    Private Sub mnuImportFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportFile.Click
      Dim ofDialog As New OpenFileDialog
      Dim fileName As String

      If (DBName Is Nothing) Then
        LogError("Please open a database or create a new one before importing files.")
        Exit Sub
      End If
      ofDialog.AddExtension = True
      ofDialog.Multiselect = True
      ofDialog.DefaultExt = "mp4"
      ofDialog.CheckFileExists = True
      If (lastDir = "") Then
        ofDialog.InitialDirectory = System.Environment.CurrentDirectory
      Else
        ofDialog.InitialDirectory = lastDir
      End If
      ofDialog.Filter = "Movies (*.mp4; *.m4v)|*.mp4;*.m4v|All Files (*.*)|*.*"
      ofDialog.Title = "Open Movie File"

      If (ofDialog.ShowDialog() = DialogResult.OK) Then
        IDXDirty = True
        Call ClearDisplay()
        mnuCancel.Visible = True
        ' DoEvents before each file lets a click on the Cancel menu run, and the loop then stops
        ' and clears the flag itself.
        For Each fileName In ofDialog.FileNames
          Application.DoEvents()
          If (cancel) Then
            mnuCancel.Visible = False
            cancel = False
            Exit For
          End If
          AddMovie(fileName)
        Next
        If (lvMovies.Items.Count > 0) Then
          ' The selection handler is called directly, with no sender or arguments, to refresh the
          ' display after the additions.
          Call lvMovies_SelectedIndexChanged(Nothing, Nothing)
        End If
        If (ofDialog.FileNames.Length > 0) Then
          ' The folder of the first chosen file is remembered in the settings as the starting
          ' folder for the next import.
          lastDir = IO.Path.GetDirectoryName(ofDialog.FileNames(0))
          SaveSetting(sectionName, "LastDir", lastDir)
        End If
        mnuCancel.Visible = False
        Me.Text = "MovieLibrary - " & DisplayDBName
      End If
    End Sub

    ''' <summary>
    ''' Recursively scans folder p and its subfolders, adds each .mp4 or .m4v file not already in
    ''' the index, and returns how many it added. A folder whose files cannot be listed adds 0. For
    ''' example, 2 new files here and 3 in a subfolder return 5.
    ''' </summary>
    Private Function GetNewMovies(ByVal p As String) As Integer
      Dim dirList() As String
      Dim total As Integer
      Dim fileName As String
      Dim foundFile As Boolean
      Dim idx As IDXData

      Try
        dirList = System.IO.Directory.GetFiles(p)
      Catch ex As Exception
        Return total
      End Try
      mnuCancel.Visible = True
      For Each fileName In dirList                                     'Process each movie
        foundFile = False
        Me.Text = "Processing " & fileName
        Application.DoEvents()
        If (cancel) Then                                                  'Stop if canceled
          mnuCancel.Visible = False
          Return total
        End If
        ' The scan stops early when AvailableVM reports less than 15 and returns the count added
        ' so far.
        If (AvailableVM() < 15) Then                                      'protect against memory overrun
          LogStatus("Cancelled due to low memory", EventLogEntryType.Information)
          mnuCancel.Visible = False
          Return total
        End If
        If (Path.GetExtension(fileName) = ".mp4") OrElse _
           (Path.GetExtension(fileName) = ".m4v") Then                    'Only process movie files
          'Look for the filename in the index.
          SyncLock syncIndex                                              'Protect thread
            For Each idx In index
              If Not (idx.status = IDXStatus.free) Then
                CheckAPD(idx, False)                                      'Make sure APD exists
                If (FileNamesMatch(fileName, idx.apd.Filename)) Then
                  foundFile = True
                  Exit For
                End If
              End If
            Next
          End SyncLock
          If (Not foundFile) Then                                           'Add only new file
            LogStatus("New file: " & fileName, EventLogEntryType.Information)
            total = total + 1
            AddMovie(fileName)
          End If
        End If
      Next
      'Now recursively process the subdirectories
      dirList = System.IO.Directory.GetDirectories(p)
      ' Subfolders are processed only after all files in this folder. A cancel seen here stops
      ' further subfolders at this level, and the cancel check inside each recursive call stops it
      ' there.
      For Each fileName In dirList                                        'Process each subdirectory
        Application.DoEvents()
        If (cancel) Then                                                  'Stop if canceled
          mnuCancel.Visible = False
          Exit For
        End If
        total = total + GetNewMovies(fileName)
      Next
      ' cancel stays set for the calling levels; mnuImportFolder_Click clears it at the end.
      mnuCancel.Visible = False
      Return total
    End Function

    ''' <summary>
    ''' Imports every new movie under a folder. Holding Shift opens EnterDirectory so a path can be
    ''' typed instead of browsed. unattended is forced True for the scan and then restored to its
    ''' earlier value.
    ''' </summary>
    Private Sub mnuImportFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportFolder.Click
      Dim fbdDialog As New FolderBrowserDialog()
      Dim total As Integer
      Dim lastUnattended As Boolean
      Dim edDialog As EnterDirectory

      lastUnattended = unattended
      unattended = True                                                         'Supress multiple file selection dialog
      If Control.ModifierKeys = Keys.Shift Then                                 'Shift-key held down
        edDialog = New EnterDirectory
        If (edDialog.ShowDialog() = DialogResult.OK) Then
          IDXDirty = True
          total = GetNewMovies(edDialog.tbDirName.Text)
          LogStatus("Added " & total & " files", EventLogEntryType.Information)
          Me.Text = "MovieLibrary - " & DisplayDBName
        End If
      Else
        If (fbdDialog.ShowDialog() = DialogResult.OK) Then
          IDXDirty = True
          total = GetNewMovies(fbdDialog.SelectedPath)
          LogStatus("Added " & total & " files", EventLogEntryType.Information)
          Me.Text = "MovieLibrary - " & DisplayDBName
        End If
      End If
      ' A cancel returns from every level with cancel still set, so a later import starts fresh.
      cancel = False
      unattended = lastUnattended
    End Sub

    Private Sub mnuPageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPageSetup.Click
      Dim psDlg As New PageSetup()
      psDlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Summary listings preview in landscape and the others in portrait. printItemCount is reset so
    ''' pd_PrintPage starts from the first item. A new PrintDocument is made on each call, so the
    ''' handler is attached only once per document.
    ''' </summary>
    Private Sub mnuPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintPreview.Click
      Dim pd As New PrintDocument()
      Dim ppvw As New PrintPreviewDialog()

      ppvw.Document = pd
      If (printListingType = listingType.summary) Then
        pd.DefaultPageSettings.Landscape = True
      Else
        pd.DefaultPageSettings.Landscape = False
      End If
      AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage
      printItemCount = 0
      ppvw.WindowState = FormWindowState.Maximized
      ppvw.ShowDialog()
    End Sub

    Private Sub mnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
      Dim result As DialogResult
      Dim pd As New PrintDocument()
      Dim pdlg As New PrintDialog()

      pdlg.Document = pd
      pdlg.UseEXDialog = True
      result = pdlg.ShowDialog()

      ' A cancelled print dialog returns before the handler is attached and before anything is
      ' printed.
      If (result = DialogResult.Cancel) Then Return

      If (printListingType = listingType.summary) Then
        pd.DefaultPageSettings.Landscape = True
      Else
        pd.DefaultPageSettings.Landscape = False
      End If

      AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage
      printItemCount = 0
      pd.Print()
    End Sub

    ''' <summary>
    ''' Only sets the flag. The import loops check it after DoEvents and stop between files or
    ''' folders.
    ''' </summary>
    Private Sub mnuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancel.Click
      cancel = True
      mnuCancel.Visible = False
    End Sub

    ''' <summary>
    ''' Appends a child element with the given name and text, but only when the field number is
    ''' selected in exportFields.
    ''' </summary>
    Private Sub AddAttr(ByRef xd As XmlDocument, ByRef parent As XmlNode, ByVal index As Integer, ByVal name As String, ByVal value As String)
      Dim xn As XmlNode

      If (exportFields.Contains(index)) Then
        xn = xd.CreateElement(name)
        xn.InnerText = value
        parent.AppendChild(xn)
      End If
    End Sub

    ''' <summary>
    ''' Fields 0 to 18 map one by one to the record's data. Field 19 expands into eight elements,
    ''' Flag1 to Flag8, from bits 0 to 7 of flags. For example, flags = 5 gives Flag1 True, Flag2
    ''' False, Flag3 True and the rest False.
    ''' </summary>
    Private Sub AddAllAttrs(ByVal xd As XmlDocument, ByVal movie As XmlNode, ByVal idx As IDXData)
      AddAttr(xd, movie, 0, "Filename", idx.apd.Filename)
      AddAttr(xd, movie, 1, "Kind", idx.apd.Kind)
      AddAttr(xd, movie, 2, "Title", idx.apd.Title)
      AddAttr(xd, movie, 3, "Director", idx.apd.Director)
      AddAttr(xd, movie, 4, "Producer", idx.apd.Producer)
      AddAttr(xd, movie, 5, "Screenwriter", idx.apd.Screenwriter)
      AddAttr(xd, movie, 6, "Cast", idx.apd.Cast)
      AddAttr(xd, movie, 7, "Actors", idx.apd.Actors)
      AddAttr(xd, movie, 8, "Date", idx.apd.MovieDate)
      AddAttr(xd, movie, 9, "Rating", idx.apd.Rating)
      AddAttr(xd, movie, 10, "Genre", idx.apd.Genre)
      AddAttr(xd, movie, 11, "TVShow", idx.apd.TVShow)
      AddAttr(xd, movie, 12, "TVSeason", idx.apd.TVSeason)
      AddAttr(xd, movie, 13, "TVEpisode", idx.apd.TVEpisodeID)
      AddAttr(xd, movie, 14, "TVEpisodeNum", idx.apd.TVEpisode)
      AddAttr(xd, movie, 15, "TVNetwork", idx.apd.TVNetwork)
      AddAttr(xd, movie, 16, "ShortDescription", idx.apd.ShortDescription)
      AddAttr(xd, movie, 17, "LongDescrription", idx.apd.LongDescription)
      AddAttr(xd, movie, 18, "Duration", idx.apd.duration.ToString)
      If (exportFields.Contains(19)) Then
        For z As Integer = 0 To 7
          If ((idx.apd.flags And (1 << z)) > 0) Then
            AddAttr(xd, movie, 19, "Flag" & (z + 1), "True")
          Else
            AddAttr(xd, movie, 19, "Flag" & (z + 1), "False")
          End If
        Next
      End If
    End Sub

    ''' <summary>
    ''' Builds a "Movies" document with one "Movie" element per list row, in display order, and
    ''' saves it indented to fn. A row that is a virtual TV show is expanded into one element per
    ''' episode, using the index positions from GetAllEpisodes.
    ''' </summary>
    Private Sub ExportXML(ByVal fn As String)
      Dim xd As New XmlDocument()
      Dim decl As XmlDeclaration
      Dim root As XmlElement
      Dim xnMovie As XmlNode
      Dim xwFile As XmlTextWriter = Nothing
      Dim didx As IDXData
      Dim z As Integer
      Dim idx As IDXData
      Dim allEpisodes As Collection
      Dim lvi As ListViewItem

      decl = xd.CreateXmlDeclaration("1.0", Nothing, Nothing)
      xd.AppendChild(decl)
      root = xd.CreateElement("Movies")
      xd.AppendChild(root)

      For Each lvi In lvMovies.Items
        With lvi
          didx = LVItoIDX(.Tag)                                         'Pick up DB index
          If (didx.apd.VirtualTVShow) Then                              'Export each episode of a TV show
            allEpisodes = GetAllEpisodes(didx)                          'Get list of all episodes
            For Each z In allEpisodes
              idx = index(z)
              CheckAPD(idx, False)                                      'Make sure APD exists (never fail)
              xnMovie = xd.CreateElement("Movie")
              root.AppendChild(xnMovie)
              Call AddAllAttrs(xd, xnMovie, idx)
            Next
          Else
            xnMovie = xd.CreateElement("Movie")
            root.AppendChild(xnMovie)
            Call AddAllAttrs(xd, xnMovie, didx)
          End If
        End With
      Next

      Try
        ' A write failure is logged and not raised, and the writer is closed either way.
        xwFile = New XmlTextWriter(fn, Nothing)
        xwFile.Formatting = System.Xml.Formatting.Indented
        xd.Save(xwFile)
      Catch ex As Exception
        LogError("Failed writing to " & fn & ".  Error = " & ex.Message)
      Finally
        If (xwFile IsNot Nothing) Then xwFile.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Each selected column name is followed by a tab, including the last one, so a header line
    ''' ends with a tab.
    ''' </summary>
    Private Sub AddHeader(ByRef sb As System.Text.StringBuilder, ByVal index As Integer, ByVal name As String)
      If (exportFields.Contains(index)) Then
        sb.Append(name & tab)
      End If
    End Sub

    ''' <summary>
    ''' sb is replaced with a new builder, and because it is ByRef the caller receives the new
    ''' header. Field numbers match those of CreateLine and AddAllAttrs.
    ''' </summary>
    Private Sub CreateHeader(ByRef sb As System.Text.StringBuilder)
      sb = New StringBuilder
      AddHeader(sb, 0, "Filename")
      AddHeader(sb, 1, "Kind")
      AddHeader(sb, 2, "Title")
      AddHeader(sb, 3, "Director")
      AddHeader(sb, 4, "Producer")
      AddHeader(sb, 5, "Screenwriter")
      AddHeader(sb, 6, "Cast")
      AddHeader(sb, 7, "Actors")
      AddHeader(sb, 8, "Date")
      AddHeader(sb, 9, "Rating")
      AddHeader(sb, 10, "Genre")
      AddHeader(sb, 11, "TVShow")
      AddHeader(sb, 12, "TVSeason")
      AddHeader(sb, 13, "TVEpisode")
      AddHeader(sb, 14, "TVEpisodeNum")
      AddHeader(sb, 15, "TVNetwork")
      AddHeader(sb, 16, "ShortDescription")
      AddHeader(sb, 17, "LongDescrription")
      AddHeader(sb, 18, "Duration")
      AddHeader(sb, 19, "Flags")
    End Sub

    ''' <summary>
    ''' An empty value becomes one space, so every selected column has content between its tabs.
    ''' Carriage returns, line feeds and tabs inside a value become spaces, so one record stays on
    ''' one line with its column count intact.
    ''' </summary>
    Private Sub AddField(ByRef sb As System.Text.StringBuilder, ByVal index As Integer, ByVal value As String)
      If (exportFields.Contains(index)) Then
        If (value = "") Then value = " "                                  'Need field to be used for parsing
        Dim chars() As Char = value.ToCharArray()
        For z As Integer = 0 To chars.Length - 1
          If (chars(z) = vbCrLf) OrElse (chars(z) = ControlChars.Lf) OrElse (chars(z) = ControlChars.Cr) OrElse (chars(z) = ControlChars.Tab) Then
            chars(z) = " "c                                               'Filter out embedded tabs and line feeds
          End If
        Next
        sb.Append(New String(chars) & tab)
      End If
    End Sub

    ''' <summary>
    ''' Replaces sb with one tab-separated line for a record, using the same field numbers as
    ''' CreateHeader.
    ''' </summary>
    Private Sub CreateLine(ByRef sb As System.Text.StringBuilder, ByVal idx As IDXData)
      sb = New StringBuilder

      AddField(sb, 0, idx.apd.Filename)
      AddField(sb, 1, idx.apd.Kind)
      ' For a real episode, where Kind is tvShow and the record is not a virtual show, the Title
      ' column shows the show's name instead of the episode title.
      If (idx.apd.Kind = tvShow) AndAlso Not (idx.apd.VirtualTVShow) Then         'Deal with lack of volume display in iTunes
        AddField(sb, 2, idx.apd.TVShow)
      Else
        AddField(sb, 2, idx.apd.Title)
      End If
      AddField(sb, 3, idx.apd.Director)
      AddField(sb, 4, idx.apd.Producer)
      AddField(sb, 5, idx.apd.Screenwriter)
      AddField(sb, 6, idx.apd.Cast)
      AddField(sb, 7, idx.apd.Actors)
      AddField(sb, 8, idx.apd.MovieDate)
      AddField(sb, 9, idx.apd.Rating)
      AddField(sb, 10, idx.apd.Genre)
      AddField(sb, 11, idx.apd.TVShow)
      AddField(sb, 12, idx.apd.TVSeason)
      AddField(sb, 13, idx.apd.TVEpisodeID)
      AddField(sb, 14, idx.apd.TVEpisode)
      AddField(sb, 15, idx.apd.TVNetwork)
      AddField(sb, 16, idx.apd.ShortDescription)
      AddField(sb, 17, idx.apd.LongDescription)
      AddField(sb, 18, idx.apd.duration.ToString)
    End Sub
  End Class
