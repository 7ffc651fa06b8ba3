Option Compare Text
Option Strict Off

Imports System.IO
Imports System.Threading
Imports System.Xml
Imports System.Text
Imports System.Drawing.Imaging

Imports iTunesLib
Imports System.Net
Imports System.Management
Imports System.Windows.Forms

Module [Global]
    ''' <summary>
    ''' Registry subkey that GetSetting and SaveSetting use for the program's preferences.
    ''' CheckRegRoot appends it to the program's Software path under the current user and creates
    ''' the subkey if it is missing.
    ''' </summary>
    Friend Const sectionName As String = "Preferences"

    Friend Const MajVersion As Integer = 2
    Friend Const MinVersion As Integer = 9
    ''' <summary>
    ''' Version number stored as the first Int32 of the database file. ReadIndex and ReadDB accept
    ''' this value or 8. A version 8 file has its header rewritten to this number after a successful
    ''' read, and any other value leads to an offer to delete the file.
    ''' </summary>
    Friend Const DBVersion As Integer = 9

    Friend Const PgmDisplayName As String = "MovieLibrary"

    ''' <summary>
    ''' Kind text that marks a TV episode. Option Compare Text makes every = test against it
    ''' case-insensitive, so "tv show" in a file also counts as an episode.
    ''' </summary>
    Friend Const tvShow As String = "TV Show"

    ''' <summary>
    ''' Field separator inside index keys. CreateIDXKey writes the fields in this order: type digit,
    ''' offset, length, flags, status, date, name. A season (type 2) adds the season number, and an
    ''' episode (type 1) adds season and episode. So movies split into 7 fields, seasons into 8 and
    ''' episodes into 9, and IdxContainsKey and CreateIDXDisplayName tell the types apart by that
    ''' count.
    ''' </summary>
    Friend Const ff As Char = ControlChars.FormFeed

    ''' <summary>
    ''' NormalizeFileName looks for this marker in an upper-cased filename, so it has to stay upper
    ''' case to be found.
    ''' </summary>
    Friend Const autoiTunesString As String = "AUTOMATICALLY ADD TO ITUNES"

    ''' <summary>
    ''' Position in this array is the error code that CheckValues adds. AddMovie turns each code
    ''' back into a field name by indexing here, so both lists must keep the same order: code 2 is
    ''' "Missing File", code 12 is "Cover Art".
    ''' </summary>
    Friend badFieldNames() As String = {"Title", "Filename", "Missing File", "Kind", "Date", "Rating", "Genre", "TV Show Name", "TV Season Number", "TV Episode Number", "Short Description", "Long Description", "Cover Art", "Duration"}

    Friend data As New ArrayList
    ''' <summary>
    ''' List of IDXData entries. An entry's position is its idxSub. IDXData is a structure, so any
    ''' change made to a copy taken from here only lasts once it is stored back, with AddIndex(idx,
    ''' True) or index(i) = idx.
    ''' </summary>
    Friend index As New ArrayList

    ''' <summary>
    ''' byKey maps the name field (field 6) of a key to an Integer array of index positions that
    ''' share that name. IdxContainsKey narrows its search through it. byShowIndex maps show name
    ''' plus ff plus season number to the position of that season's type 2 entry. Both are filled
    ''' only when AddIndex appends, not on replace.
    ''' </summary>
    Friend byKey As New Hashtable
    Friend byShowIndex As New Hashtable

    Friend syncAPD As New Object
    Friend syncAPDPos As New Object
    Friend syncIndex As New Object

    Friend shares As New ArrayList

    Friend machineName As String

    ''' <summary>
    ''' The reader and writer below share this one FileStream. Every ReadAt, WriteAt or WriteAtEnd
    ''' moves the same position, so none of them can rely on where the stream was left before.
    ''' </summary>
    Friend fsDB As FileStream
    Friend brDB As BinaryReader
    Friend bwDB As BinaryWriter

    Friend database As MovieDatabase
    ''' <summary>
    ''' Set by AddIndex and SetCompositeFlag. SaveDatabase returns at once while it is False.
    ''' </summary>
    Friend IDXDirty As Boolean

    Friend DBLoadComplete As Boolean

    Friend lvImageList As New ImageList
    Friend userGenres As New Collection

    Friend LogFile As IO.StreamWriter = Nothing

    Friend theForm As mainForm

#Region "Printing"
    Friend printFont As Font = New Font("Arial", 10)

    Friend useLongDescription As Boolean
    Friend printListingType As listingType

    Friend headerText As String = "Movie Library"

    ''' <summary>
    ''' One label per flag bit, bit i having label i. Bits 0 to 3 are fixed. Entries 4 to 7 stay
    ''' Nothing until ReadPreferences loads Label1 to Label4, and GetFlagIndex searches only those
    ''' four.
    ''' </summary>
    Friend flagLabels() As String = {"Watched", "Never Watch", "Watch Soon", "New", Nothing, Nothing, Nothing, Nothing}
    ''' <summary>
    ''' Character codes of the shortcut key for each flag bit, in the same order as flagLabels.
    ''' Entries 4 to 7 come from the Key1 to Key4 preferences, upper-cased.
    ''' </summary>
    Friend flagKeys() As Integer = {Asc("W"), Asc("D"), Asc("S"), Asc("N"), 0, 0, 0, 0}

    Friend exportFields As New Collection
#End Region

#Region "system variables"
    Friend ExePath As String
    Friend DBPath As String
    Friend exportPath As String
    Friend exportType As String

    Friend DBName As String
    Friend IDXName As String

    Friend answerYesOnErrors As Boolean

    Friend DisplayDBName As String

    Friend MyGUID As String

    Friend decoding As Boolean
    Friend loadComplete As Boolean

    Friend backupPath As String
    Friend archivePath As String
    Friend cancel As Boolean

    Friend moviePlayer As String

    Friend parmFilterKind As String

    Friend MLDroidFileName As String

    Friend sortDescending As Boolean
    Friend refreshing As Boolean

    Friend tFill As System.Threading.Thread

    Friend lastDir As String
    Friend findFilesDir As String

    Friend checkForUpdates As Boolean
    Friend errorReported As Boolean
    Friend errorFlag As Boolean

    Friend dontSave As Boolean

    Friend allSeasonEpisodes As Boolean

    Friend stopFill As Boolean

    Friend displayYear As Boolean
    Friend stripParens As Boolean
    Friend sortList As Boolean
    Friend updateiTunes As Boolean
    Friend iTunesAttached As Boolean
    Friend hideArchived As Boolean
    Friend autoITunes As Boolean
    Friend MLDroid As Boolean

    Friend checkForUpdateDays As Integer

    Friend maxDescLines As Integer
#End Region

    Friend dirRedirectFrom As String
    Friend dirRedirectTo As String

    Friend exportEpisodes As Boolean

    Friend unattended As Boolean
    ''' <summary>
    ''' Flags given to an item that AddMovie adds outside a refresh. 8 is 1 &lt;&lt; 3, and
    ''' flagLabels(3) is "New", so new items start with only that bit set. ReadPreferences replaces
    ''' it with any stored defaultFlag below 256.
    ''' </summary>
    Friend defaultFlag As Byte = 8

    ''' <summary>
    ''' ReadPreferences only takes numeric values up to 2 for this setting.
    ''' </summary>
    Friend overwrite As Integer

    Friend iTunesApp As iTunesLib.iTunesApp = Nothing
    Friend iTunesLibPlaylist As iTunesLib.IITLibraryPlaylist
    Friend movieTracks As iTunesLib.IITTrackCollection
    Friend tvTracks As iTunesLib.IITTrackCollection
    Friend iTunesSrc As iTunesLib.IITSource

    ''' <summary>
    ''' Each atomString is "system|label|number|", compared as a whole by atomRatingToKnownRating
    ''' against the content rating text read from a file. The matching displayString is what ReadAP
    ''' stores as the rating. The first entry that matches wins, and unmatched text becomes
    ''' "Unknown".
    ''' </summary>
    Friend knownRatings() As knownRatingsData = {New knownRatingsData("mpaa|G|100|", "G"),
                                              New knownRatingsData("mpaa|PG|200|", "PG"),
                                              New knownRatingsData("mpaa|PG-13|300|", "PG-13"),
                                              New knownRatingsData("mpaa|R|400|", "R"),
                                              New knownRatingsData("mpaa|NC-17|500|", "NC-17"),
                                              New knownRatingsData("mpaa|UNRATED|600|", "Unrated"),
                                              New knownRatingsData("mpaa|NR|600|", "NR"),
                                              New knownRatingsData("us-tv|TV-Y|200|", "TV-Y"),
                                              New knownRatingsData("us-tv|TV-Y7|100|", "TV-Y7"),
                                              New knownRatingsData("us-tv|TV-G|300|", "TV-G"),
                                              New knownRatingsData("us-tv|TV-PG|400|", "TV-PG"),
                                              New knownRatingsData("us-tv|TV-14|500|", "TV-14"),
                                              New knownRatingsData("us-tv|TV-MA|600|", "TV-MA"),
                                              New knownRatingsData("uk-movie|U|100|", "U"),
                                              New knownRatingsData("uk-movie|Uc|150|", "Uc"),
                                              New knownRatingsData("uk-movie|PG|200|", "PG (UK)"),
                                              New knownRatingsData("uk-movie|12|300|", "12 (UK)"),
                                              New knownRatingsData("uk-movie|12A|325|", "12A"),
                                              New knownRatingsData("uk-movie|15|350|", "15 (UK)"),
                                              New knownRatingsData("uk-movie|18|400|", "18 (UK)"),
                                              New knownRatingsData("uk-movie|E|600|", "E (UK)"),
                                              New knownRatingsData("uk-movie|UNRATED|900|", "UNRATED (UK)"),
                                              New knownRatingsData("nz-movie|E|0|", "E (NZ)"),
                                              New knownRatingsData("nz-movie|G|100|", "G (NZ)"),
                                              New knownRatingsData("nz-movie|PG|200|", "PG (NZ)"),
                                              New knownRatingsData("nz-movie|M|300|", "M (NZ)"),
                                              New knownRatingsData("nz-movie|R13|325|", "R13"),
                                              New knownRatingsData("nz-movie|R15|350|", "R15"),
                                              New knownRatingsData("nz-movie|R16|375|", "R16"),
                                              New knownRatingsData("nz-movie|R18|400|", "R18"),
                                              New knownRatingsData("nz-movie|R|500|", "R (NZ)"),
                                              New knownRatingsData("nz-movie|UNRATED|900|", "UNRATED (NZ)"),
                                              New knownRatingsData("nz-tv|G|200|", "G (NZ-TV)"),
                                              New knownRatingsData("nz-tv|PGR|400|", "PGR"),
                                              New knownRatingsData("nz-tv|AO|600|", "AO"),
                                              New knownRatingsData("nz-tv|UNRATED|900|", "UNRATED (NZ-TV)"),
                                              New knownRatingsData("au-movie|E|0|", "E (AU)"),
                                              New knownRatingsData("au-movie|G|100|", "G (AU)"),
                                              New knownRatingsData("au-movie|PG|200|", "PG (AU)"),
                                              New knownRatingsData("au-movie|M|350|", "M (AU)"),
                                              New knownRatingsData("au-movie|MA 15+|375|", "MA 15+"),
                                              New knownRatingsData("au-movie|R18+|400|", "R18+"),
                                              New knownRatingsData("au-movie|X18+|600|", "X18+"),
                                              New knownRatingsData("au-movie|UNRATED|900|", "UNRATED (AU)"),
                                              New knownRatingsData("au-tv|P|100|", "P"),
                                              New knownRatingsData("au-tv|C|200|", "C (AU-TV)"),
                                              New knownRatingsData("au-tv|G|300|", "G (AU-TV)"),
                                              New knownRatingsData("au-tv|PG|400|", "PG (AU-TV)"),
                                              New knownRatingsData("au-tv|M|500|", "M (AU-TV)"),
                                              New knownRatingsData("au-tv|MA 15+|550|", "MA 15+"),
                                              New knownRatingsData("au-tv|AV 15+|575|", "AV 15+"),
                                              New knownRatingsData("au-tv|UNRATED|900|", "UNRATED (AU-TV)"),
                                              New knownRatingsData("ca-movie|G|100|", "G (CA)"),
                                              New knownRatingsData("ca-movie|PG|200|", "PG (CA)"),
                                              New knownRatingsData("ca-movie|14|325|", "14"),
                                              New knownRatingsData("ca-movie|18|400|", "18 (CA)"),
                                              New knownRatingsData("ca-movie|R|500|", "R (CA)"),
                                              New knownRatingsData("ca-movie|E|600|", "E (CA)"),
                                              New knownRatingsData("ca-movie|UNRATED|900|", "UNRATED (CA)"),
                                              New knownRatingsData("ca-tv|C|100|", "C (CA-TV)"),
                                              New knownRatingsData("ca-tv|C8|200|", "C8"),
                                              New knownRatingsData("ca-tv|G|300|", "G (CA-TV)"),
                                              New knownRatingsData("ca-tv|PG|400|", "PG (CA-TV)"),
                                              New knownRatingsData("ca-tv|14+|500|", "14+"),
                                              New knownRatingsData("ca-tv|18+|600|", "18+"),
                                              New knownRatingsData("ca-tv|UNRATED|900|", "UNRATED (CA-TV)"),
                                              New knownRatingsData("fr-movie|U|100|", "U"),
                                              New knownRatingsData("fr-movie|10|200|", "10"),
                                              New knownRatingsData("fr-movie|12|300|", "12"),
                                              New knownRatingsData("fr-movie|16|375|", "16"),
                                              New knownRatingsData("fr-movie|18|400|", "18"),
                                              New knownRatingsData("fr-movie|E|900|", "E"),
                                              New knownRatingsData("fr-tv|10|200|", "10 (FR-TV)"),
                                              New knownRatingsData("fr-tv|12|300|", "12 (FR-TV)"),
                                              New knownRatingsData("fr-tv|16|375|", "16 (FR-TV)"),
                                              New knownRatingsData("fr-tv|18|400|", "18 (FR-TV)"),
                                              New knownRatingsData("ie-movie|G|100|", "G (IE)"),
                                              New knownRatingsData("ie-movie|PG|200|", "PG (IE)"),
                                              New knownRatingsData("ie-movie|12|300|", "12 (IE)"),
                                              New knownRatingsData("ie-movie|15|350|", "15 (IE)"),
                                              New knownRatingsData("ie-movie|16|375|", "16"),
                                              New knownRatingsData("ie-movie|18|400|", "18 (IE)"),
                                              New knownRatingsData("ie-movie|UNRATED|900|", "UNRATED (IE)"),
                                              New knownRatingsData("ie-tv|GA|100|", "GA"),
                                              New knownRatingsData("ie-tv|Ch|200|", "Ch"),
                                              New knownRatingsData("ie-tv|YA|400|", "YA"),
                                              New knownRatingsData("ie-tv|PS|500|", "PS"),
                                              New knownRatingsData("ie-tv|MA|600|", "MA (IE-TV)"),
                                              New knownRatingsData("ie-tv|UNRATED|900|", "UNRATED (IE-TV)"),
                                              New knownRatingsData("jp-movie|G|100|", "G"),
                                                New knownRatingsData("jp-movie|PG12|300|", "PG12"),
                                                New knownRatingsData("jp-movie|R15+|350|", "R15+"),
                                                New knownRatingsData("jp-movie|R18+|400|", "R18+"),
                                              New knownRatingsData("de-movie|FSK 0|100|", "FSK 0"),
                                              New knownRatingsData("de-movie|FSK 6|200|", "FSK 6"),
                                              New knownRatingsData("de-movie|FSK 12|300|", "FSK 12"),
                                              New knownRatingsData("de-movie|FSK 16|400|", "FSK 16"),
                                              New knownRatingsData("de-movie|FSK 18|500|", "FSK 18"),
                                           New knownRatingsData("de-movie|ab 0 Jahren|100|", "ab 0 Jahren"),
                                           New knownRatingsData("de-movie|ab 6 Jahren|200|", "ab 6 Jahren"),
                                           New knownRatingsData("de-movie|ab 12 Jahren|300|", "ab 12 Jahren"),
                                           New knownRatingsData("de-movie|ab 16 Jahren|400|", "ab 16 Jahren"),
                                           New knownRatingsData("de-movie|ab 18 Jahren|500|", "ab 18 Jahren")}

    Friend filterTitle As String
    Friend filterActor As String
    Friend filterDirector As String
    Friend filterKind As String
    ''' <summary>
    ''' FilterByGenre accepts an item only when every entry here is among the item's genres.
    ''' </summary>
    Friend filterGenres() As String

    ''' <summary>
    ''' Inclusive bounds that FilterByYear compares against the first four characters of a date.
    ''' </summary>
    Friend filterYearStart As Integer
    Friend filterYearEnd As Integer

    ''' <summary>
    ''' Read by FilterByFlag. -1 selects items with neither bit 0 nor bit 1 set, and -2 selects
    ''' items without bit 128. 0 selects items with no flags at all, and any other value is a mask
    ''' in which any one matching bit is enough.
    ''' </summary>
    Friend filterFlag As Integer

#Region "delegates"
    Public Delegate Sub AddLVCallback(ByVal idx As IDXData)
    ''' <summary>
    ''' Adds one index entry to the movie list. A call from a worker thread is replayed on the UI
    ''' thread, with only idx passed on, so forceDisplay takes its default of False there. The
    ''' entry's text is its display name, and its image is the lowest set flag bit.
    ''' </summary>
    Friend Sub AddLVItem(ByVal idx As IDXData, Optional ByVal forceDisplay As Boolean = False)

        If theForm.lvMovies.InvokeRequired Then
            Dim d As New AddLVCallback(AddressOf AddLVItem)
            theForm.lvMovies.Invoke(d, New Object() {idx})
        Else
            Dim lvi As ListViewItem
            Dim searchType As String = idx.key.Substring(0, 1)
            ' Decides visibility by the type digit. Types 0 and 3 always show. A season row (2)
            ' shows only when episodes are not listed one by one, and an episode (1) shows only
            ' when allSeasonEpisodes is on. For example, with allSeasonEpisodes off, type 1 gives
            ' (False OrElse (True AndAlso True)) and exits, while type 2 gives False and is added.
            If Not forceDisplay AndAlso (searchType <> "0") AndAlso
                (searchType <> "3") AndAlso
                ((allSeasonEpisodes AndAlso searchType = "2") OrElse
                (Not allSeasonEpisodes AndAlso searchType <> "2")) Then
                Exit Sub
            Else
                lvi = theForm.lvMovies.Items.Add(idx.ToString, GetImageIndex(idx.flags))
                lvi.Tag = idx
                If (searchType = "2") Then
                    lvi.ForeColor = Color.Green
                End If
            End If
        End If
    End Sub

    Public Delegate Sub LVClearCallback()
    ''' <summary>
    ''' Sorting is switched off before clearing, so the items FillLV adds next are not re-sorted on
    ''' each insert. SortLVList switches it back on afterwards.
    ''' </summary>
    Friend Sub LVClear()
        If theForm.lvMovies.InvokeRequired Then
            Dim d As New LVClearCallback(AddressOf LVClear)
            theForm.Invoke(d, New Object() {})
        Else
            theForm.lvMovies.Sorting = SortOrder.None
            theForm.lvMovies.Items.Clear()
        End If

    End Sub

    Public Delegate Sub RemoveLVCallback(ByVal apd As APData)
    ''' <summary>
    ''' Finds a list item by rebuilding its text from the record with LVTitleFromAPD. Display names
    ''' built with the year end in a space, which is why the item text is trimmed before comparing.
    ''' Only the first match is removed.
    ''' </summary>
    Private Sub RemoveLVItem(ByVal apd As APData)

        If theForm.lvMovies.InvokeRequired Then
            Dim d As New RemoveLVCallback(AddressOf RemoveLVItem)
            theForm.Invoke(d, New Object() {apd})
        Else
            Dim lvtitle = LVTitleFromAPD(apd)

            Dim lvi As ListViewItem
            For Each lvi In theForm.lvMovies.Items
                If lvi.Text.Trim = lvtitle Then
                    theForm.lvMovies.Items.Remove(lvi)
                    Exit For
                End If
            Next
        End If
    End Sub

    Public Delegate Sub SetLVFocusCallback()
    ''' <summary>
    ''' Gives the list focus and selects its first row. An empty list is left alone.
    ''' </summary>
    Private Sub SetLVFocus()

        If theForm.lvMovies.InvokeRequired Then
            Dim d As New SetLVFocusCallback(AddressOf SetLVFocus)
            theForm.Invoke(d, New Object() {})
        Else
            If (theForm.lvMovies.Items.Count > 0) Then
                theForm.lvMovies.Focus()
                theForm.lvMovies.Items(0).Selected = True
            End If
        End If
    End Sub

    Public Delegate Sub SetTextCallback(ByVal title As String)
    Private Sub SetText(ByVal title As String)

        If theForm.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetText)
            theForm.Invoke(d, New Object() {title})
        Else
            theForm.Text = title
        End If
    End Sub

    Public Delegate Sub BeginUpdateCallback(ByVal b As Boolean)
    ''' <summary>
    ''' True disables the menus and buttons that read or write the database, and suspends list
    ''' painting. False restores both. FillLV calls it with True before filling and False
    ''' afterwards, and every True needs its False, or painting stays suspended.
    ''' </summary>
    Private Sub BeginUpdate(ByVal b As Boolean)

        If theForm.lvMovies.InvokeRequired Then
            Dim d As New BeginUpdateCallback(AddressOf BeginUpdate)
            theForm.Invoke(d, New Object() {b})
        Else
            theForm.mnuExport.Enabled = Not b
            theForm.mnuCompact.Enabled = Not b

            theForm.mnuImportFile.Enabled = Not b
            theForm.mnuImportFolder.Enabled = Not b
            theForm.mnuNew.Enabled = Not b
            theForm.mnuOpen.Enabled = Not b
            theForm.mnuSave.Enabled = Not b
            theForm.mnuPageSetup.Enabled = Not b
            theForm.mnuPrint.Enabled = Not b
            theForm.mnuPrintPreview.Enabled = Not b
            theForm.mnuSearch.Enabled = Not b
            theForm.mnuMLDroid.Enabled = Not b

            theForm.mnuBackup.Enabled = Not b
            theForm.mnuArchive.Enabled = Not b

            theForm.btnEnlarge.Enabled = Not b

            theForm.mnuValidate.Enabled = Not b

            theForm.mnuHideArchived.Enabled = Not b

            If b Then
                theForm.lvMovies.BeginUpdate()
            Else
                theForm.lvMovies.EndUpdate()
            End If

        End If

    End Sub

    Public Delegate Sub SortLVListCallback()
    ''' <summary>
    ''' Sorts only when there are items. The direction comes from sortDescending, and the order
    ''' comes from ListViewItemComparer.
    ''' </summary>
    Private Sub SortLVList()

        If theForm.lvMovies.InvokeRequired Then
            Dim d As New SortLVListCallback(AddressOf SortLVList)
            theForm.Invoke(d, New Object() {})
        Else
            If theForm.lvMovies.Items.Count > 0 Then
                If sortDescending Then
                    theForm.lvMovies.Sorting = SortOrder.Descending
                Else
                    theForm.lvMovies.Sorting = SortOrder.Ascending
                End If
                theForm.lvMovies.ListViewItemSorter = New ListViewItemComparer
                theForm.lvMovies.Sort()
            End If
        End If

    End Sub

#End Region

#Region "AddIndexByKey"
    ''' <summary>
    ''' Two modes. Without replace, the entry is appended, its position goes into idx.idxSub
    ''' (visible to the caller through ByRef), and it is registered in byKey and, for a season key,
    ''' in byShowIndex. With replace, the entry simply overwrites the slot at its existing idxSub
    ''' and the lookup tables are left untouched. Both modes mark the index dirty.
    ''' </summary>
    Friend Sub AddIndex(ByRef idx As IDXData, Optional ByVal replace As Boolean = False)
        Dim ar As String()
        Dim idxArray() As Integer = Nothing
        SyncLock syncIndex
            ' ArrayList.Add stores a copy taken before idxSub is known. The next line stores the
            ' entry again, so the copy in the list carries its own position.
            If Not replace Then idx.idxSub = index.Add(idx)
            index(idx.idxSub) = idx
            IDXDirty = True

            If replace Then Exit Sub

            ar = idx.key.Split(ff)
            ' A key with fewer than 7 fields stays in index but never enters byKey, so
            ' IdxContainsKey cannot find it.
            If ar.Length < 7 Then
                LogError("Index key doesn't have the correct number of fields: " & idx.key)
                Exit Sub
            End If

            Dim s As String
            If Not byKey.Contains(ar(6)) Then
                ' ReDim Preserve on an array that is Nothing creates a one-element array for the
                ' first entry with this name.
                ReDim Preserve idxArray(0)
                idxArray(0) = idx.idxSub
                byKey.Add(ar(6), idxArray)
            Else
                idxArray = byKey(ar(6))
                ' Grows the array by one: an upper bound equal to the old length adds a single
                ' slot at the end. For example, positions {4, 9} become {4, 9, new}. ReDim makes a
                ' new array, so it has to be stored back in byKey.
                ReDim Preserve idxArray(idxArray.Length)
                idxArray(idxArray.Length - 1) = idx.idxSub
                byKey(ar(6)) = idxArray
            End If

            If ar(0) = "2" Then
                If ar.Length = 8 Then
                    s = ar(6) & ff & ar(7)
                    ' The first season entry registered for a show and season is the one
                    ' GetVirtTVShowIndex returns. Later ones are only logged.
                    If Not byShowIndex.Contains(s) Then
                        byShowIndex.Add(s, idx.idxSub)
                    Else
                        LogStatus("Duplicate virtual TV entry: " & ar(6) & ", " & ar(7), EventLogEntryType.Information)
                    End If
                End If
            End If

        End SyncLock


    End Sub
#End Region

#Region "add movie"
    ''' <summary>
    ''' Adds one file to the open database. It reads the file's tags, tidies the genre list, checks
    ''' the fields, and builds the key. A file already in the index is refreshed instead of added
    ''' again. Otherwise its record is appended to the database file and indexed, shown in the list,
    ''' counted in its season, and, when MLDroid is on, appended to that file too.
    ''' </summary>
    Friend Sub AddMovie(ByVal fn As String)
        Dim apd As APData
        Dim checkVals As Collection

        apd = ReadAP(fn)
        If apd Is Nothing Then
            LogStatus("File " & fn & " is not a valid movie file.", EventLogEntryType.Information)
            Exit Sub
        End If

        If apd.Genre IsNot Nothing Then
            ' Removes empty genre entries left between commas and a trailing comma. For example,
            ' "Drama,,Comedy," becomes "Drama,Comedy,", then "Drama,Comedy".
            If apd.Genre.Contains(",,") Then apd.Genre = apd.Genre.Replace(",,", ",")
            If apd.Genre.Substring(apd.Genre.Length - 1) = "," Then
                apd.Genre = apd.Genre.Substring(0, apd.Genre.Length - 1)
            End If
        End If

        apd.Filename = fn

        If apd.Title Is Nothing Then
            LogStatus("File " & fn & " doesn't have a title, the filename minus the ext will be used.", EventLogEntryType.Information)
            apd.Title = TitleFromFilename(fn)
        End If

        checkVals = CheckValues(apd)
        ' CheckValues gives one code per invalid field. The codes become field names, one per
        ' line, with the last line break removed. The names are always logged, and the user is
        ' asked to confirm only when neither unattended nor answerYesOnErrors is set.
        If checkVals.Count > 0 Then

            Dim sb As New StringBuilder
            For Each i As Integer In checkVals
                sb.Append(badFieldNames(i) & vbCrLf)
            Next
            If sb.Length > 2 Then sb.Remove(sb.Length - 2, 2)
            LogStatus("The following fields in " & apd.Title & " were invalid." & vbCrLf & sb.ToString, EventLogEntryType.Information)

            If Not unattended AndAlso Not answerYesOnErrors Then
                If MsgBox("The following fields in " & apd.Title & " were invalid, add anyway?" & vbCrLf & sb.ToString, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
            End If
        End If

        Dim key As String = CreateIDXKey(apd)
        ' CreateIDXKey returns "" only for a Kind it does not recognise, and it has already logged
        ' that.
        If key = "" Then
            Exit Sub
        End If

        ' An exact match, including the year for movies, means the file is already indexed. Its
        ' entry is brought up to date instead of creating a second record.
        Dim idxexists As Integer = IdxContainsKey(key)
        If idxexists <> -1 Then
            RefreshMovie(apd, index(idxexists), False)
            Exit Sub
        End If

        ' This key still holds the record's unwritten offset. The offset and length are replaced
        ' once the record has been appended below.
        Dim idx As IDXData = ParseIDX(key)
        If idx.displayName = "" Then
            Exit Sub
        End If
        idx.apd = apd
        idx.status = IDXStatus.dirty
        ' A refresh keeps the flags the record already has. Only a genuinely new item gets
        ' defaultFlag.
        If refreshing = False Then
            idx.apd.flags = defaultFlag
            idx.flags = defaultFlag
        End If

        idx.apd.WriteAtEnd(bwDB)

        Try
            ' the trailing byte that WriteAtEnd leaves belongs to the next record
            idx.apdLength = bwDB.BaseStream.Position - idx.apd.offset - 1
        Catch e As ObjectDisposedException
            Exit Sub
        End Try
        idx.apdOffset = idx.apd.offset
        ' Rebuilt now that WriteAtEnd has given the record its file offset, so the key that
        ' reaches the index holds the real position.
        idx.key = CreateIDXKey(idx.apd)

        AddIndex(idx)

        ' Same visibility rule as AddLVItem: episodes get their own row only when
        ' allSeasonEpisodes is on.
        If allSeasonEpisodes OrElse apd.Kind <> tvShow Then

            Dim lv As ListViewItem = mainForm.lvMovies.Items.Add(idx.displayName, GetImageIndex(idx.flags))
            lv.Tag = idx
        End If

        ' virtual tv show processing
        If apd.Kind = tvShow Then

            ' A season record is looked up by show name and season number through byShowIndex.
            Dim idxShowIdx As Integer = GetVirtTVShowIndex(apd.TVShow, apd.TVSeason)
            If idxShowIdx = -1 Then
                ' have to add a new virtual tv show record
                Dim idxshow As New IDXData

                ' The season record is a clone of the first episode found. Its title becomes the
                ' show name, its episode number field holds the episode count (starting at 1), and
                ' it is marked virtual. It is keyed with the dirty status, so SaveDatabase will
                ' write it again.
                idxshow.apd = idx.apd.Clone()
                idxshow.apd.TVEpisode = 1
                idxshow.apd.Title = idx.apd.TVShow
                idxshow.flags = idx.flags
                idxshow.apd.VirtualTVShow = True
                ' the season gets a record of its own, as ReadIndex gives it
                idxshow.apd.WriteAtEnd(bwDB)
                idxshow.apdOffset = idxshow.apd.offset
                idxshow.apdLength = GetSizeOfAPD(idxshow.apd)
                idxshow.status = IDXStatus.dirty

                idxshow.key = CreateIDXKey(idxshow.apd, True)
                idxshow.displayName = CreateIDXDisplayName(idxshow.key)
                AddIndex(idxshow)

                If Not allSeasonEpisodes Then
                    Dim lv As ListViewItem = mainForm.lvMovies.Items.Add(idxshow.displayName, GetImageIndex(idxshow.flags))
                    lv.Tag = idxshow
                    lv.ForeColor = Color.Green
                End If
            Else
                ' A refresh re-adds an episode that is already counted, so the season's count is
                ' only raised for a new episode. idxSeason is a copy of the stored structure, but
                ' its apd refers to the same APData object, so the raised count is visible through
                ' the stored entry too.
                If refreshing = False Then
                    ' need to increment the episode count

                    Dim idxSeason As IDXData = index(idxShowIdx)

                    idxSeason.apd.TVEpisode = idxSeason.apd.TVEpisode + 1
                    idxSeason.status = IDXStatus.dirty

                    If Not allSeasonEpisodes Then
                        Dim lv As ListViewItem = GetLVI(idxSeason)

                        If Not (lv Is Nothing) Then
                            lv.Tag = idxSeason
                        End If
                    End If
                End If
            End If

        End If

        ' Each added item becomes one appended line in the MLDroid file. The file is opened in
        ' append mode and closed again for every item.
        If MLDroid Then
            If MLDroidFileName = "" Then
                LogError("Filename not set for MLDroid database, update skipped.")
            Else
                Dim sw As StreamWriter
                Try
                    sw = New StreamWriter(MLDroidFileName, True)
                    WriteMLDroidLine(sw, idx)
                    sw.Close()
                Catch ex As Exception
                    LogError("Could not open " & MLDroidFileName & " (MLDroid Database).  update skipped.")
                End Try

            End If
        End If
        ' The selection handler is called directly, so the detail fields reflect the list after
        ' the additions.
        mainForm.lvMovies_SelectedIndexChanged(Nothing, Nothing)

    End Sub
#End Region

#Region "MLDroid"
    ''' <summary>
    ''' Lets the user pick or name the MLDroid file. CheckFileExists is off, so a new name is
    ''' accepted. On OK, the name is stored in the registry and the MLDroid menu is shown. The
    ''' result tells whether a name was chosen.
    ''' </summary>
    Friend Function SetMLDroidFilename() As Boolean
        Dim dlg As New OpenFileDialog

        dlg.AddExtension = True
        dlg.Multiselect = False
        dlg.DefaultExt = "mldroid"
        dlg.CheckFileExists = False
        dlg.InitialDirectory = DBPath

        dlg.Filter = "MLDroid Database (*.mldroid)|*.mldroid|All Files (*.*)|*.*"
        dlg.Title = "Set MLDroid Database"
        dlg.FileName = MLDroidFileName

        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            MLDroidFileName = dlg.FileName
            SaveSetting(sectionName, "MLDroidFilename", MLDroidFileName)
            theForm.mnuMLDroid.Visible = True

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Builds the path under which a file is known outside this program. The path is upper-cased
    ''' and searched for the marker. For example, "D:\Media\Automatically Add To iTunes\Film.m4v"
    ''' becomes "D:\MEDIA\" plus "Movies\FILM.M4V", and an episode goes under "TV
    ''' Shows\&lt;show&gt;\" instead. The redirect prefix is then swapped. autoiTunes is only ever
    ''' set to True here, never back to False.
    ''' </summary>
    Friend Function NormalizeFileName(ByVal apd As APData, Optional ByRef autoiTunes As Boolean = False) As String

        Dim filename = apd.Filename.ToUpper

        Dim i = filename.IndexOf(autoiTunesString)
        If i <> -1 Then
            autoiTunes = True
            Dim relname = Path.GetFileName(filename)
            filename = filename.Substring(0, i)
            If apd.Kind = tvShow AndAlso Not apd.TVShow = "" Then
                filename = filename & "TV Shows\" & apd.TVShow & "\" & relname
            Else
                filename = filename & "Movies\" & relname
            End If
        End If

        ' dirRedirectFrom is upper-cased when the preferences are read, so it can match the
        ' upper-cased name. Only a leading match is replaced.
        If Not dirRedirectFrom = "" AndAlso filename.StartsWith(dirRedirectFrom) Then
            filename = dirRedirectTo & filename.Substring(dirRedirectFrom.Length)
        End If

        Return filename

    End Function

    ''' <summary>
    ''' An empty value is written as a single space so that the column is still present. Line breaks
    ''' and tabs are replaced by spaces, because a tab ends each field and a line ends each record.
    ''' </summary>
    Private Sub WriteMLDroidField(ByVal value As String, ByVal sw As StreamWriter)
        If value = "" Then value = " "

        Dim carray() As Char = value.ToCharArray()
        For i As Integer = 0 To carray.Length - 1
            If carray(i) = vbCrLf OrElse carray(i) = vbLf OrElse carray(i) = vbCr OrElse carray(i) = vbTab Then
                carray(i) = " "
            End If
        Next

        sw.Write(New String(carray) & vbTab)
    End Sub

    ''' <summary>
    ''' Writes six text fields, each ending in a tab, then one True or False column for each flag
    ''' bit 0 to 7. The last tab is removed before the line ends. For example, flags 9 (bits 0 and
    ''' 3) give True, False, False, True, False, False, False, False.
    ''' </summary>
    Friend Sub WriteMLDroidLine(ByVal sw As StreamWriter, ByVal idx As IDXData)

        Dim sb As New StringBuilder

        WriteMLDroidField(idx.apd.Title, sw)
        WriteMLDroidField(idx.apd.Actors, sw)
        WriteMLDroidField(idx.apd.MovieDate, sw)
        WriteMLDroidField(idx.apd.Genre, sw)
        WriteMLDroidField(idx.apd.LongDescription, sw)
        WriteMLDroidField(idx.apd.duration.ToString, sw)

        For i As Integer = 0 To 7
            If (idx.apd.flags And (1 << i)) > 0 Then
                sb.Append("True" & vbTab)
            Else
                sb.Append("False" & vbTab)
            End If
        Next
        sb.Remove(sb.Length - 1, 1)
        sw.WriteLine(sb.ToString)

    End Sub

    ''' <summary>
    ''' Copies each field that differs from the freshly read data into the stored entry and marks
    ''' the entry dirty, then rebuilds its key and stores it back. The stored record is first read
    ''' in full, so the comparison is against complete data. With Option Compare Text, a change only
    ''' in letter case does not count as a difference for the string fields.
    ''' </summary>
    Friend Sub RefreshMovie(ByVal apd As APData, ByVal idx As IDXData, ByVal setLV As Boolean)
        ' compares apd against index and 
        If stripParens Then
            apd.Title = RemoveParens(apd.Title)
            apd.TVShow = RemoveParens(apd.TVShow)
        End If

        CheckAPD(idx, True)
        ' a season's record is a clone of an episode's: it keeps its own title and episode count
        If idx.key.StartsWith("2") Then
            apd.Title = idx.apd.Title
            apd.TVEpisode = idx.apd.TVEpisode
        End If

        If Not apd.Filename = idx.apd.Filename Then
            idx.apd.Filename = apd.Filename
            idx.status = IDXStatus.dirty
        End If

        If Not apd.Title = idx.apd.Title Then
            idx.apd.Title = apd.Title
            idx.status = IDXStatus.dirty
        End If

        If Not apd.Director = idx.apd.Director Then
            idx.apd.Director = apd.Director
            idx.status = IDXStatus.dirty
        End If

        If Not apd.Producer = idx.apd.Producer Then
            idx.apd.Producer = apd.Producer
            idx.status = IDXStatus.dirty
        End If


        If Not apd.Screenwriter = idx.apd.Screenwriter Then
            idx.apd.Screenwriter = apd.Screenwriter
            idx.status = IDXStatus.dirty
        End If

        If Not apd.Cast = idx.apd.Cast Then
            idx.apd.Cast = apd.Cast
            idx.status = IDXStatus.dirty
        End If

        If Not apd.Actors = idx.apd.Actors Then
            idx.apd.Actors = apd.Actors
            idx.status = IDXStatus.dirty
        End If

        If Not apd.MovieDate = idx.apd.MovieDate Then
            idx.apd.MovieDate = apd.MovieDate
            idx.status = IDXStatus.dirty
        End If

        If Not apd.Rating = idx.apd.Rating Then
            idx.apd.Rating = apd.Rating
            idx.status = IDXStatus.dirty
        End If

        If Not apd.Genre = idx.apd.Genre Then
            idx.apd.Genre = apd.Genre
            idx.status = IDXStatus.dirty
        End If

        If Not apd.TVShow = idx.apd.TVShow Then
            idx.apd.TVShow = apd.TVShow
            idx.status = IDXStatus.dirty
        End If

        If apd.TVSeason <> idx.apd.TVSeason Then
            idx.apd.TVSeason = apd.TVSeason
            idx.status = IDXStatus.dirty
        End If

        If Not apd.TVEpisodeID = idx.apd.TVEpisodeID Then
            idx.apd.TVEpisodeID = apd.TVEpisodeID
            idx.status = IDXStatus.dirty
        End If

        If apd.TVEpisode <> idx.apd.TVEpisode Then
            idx.apd.TVEpisode = apd.TVEpisode
            idx.status = IDXStatus.dirty
        End If

        If Not apd.TVNetwork = idx.apd.TVNetwork Then
            idx.apd.TVNetwork = apd.TVNetwork
            idx.status = IDXStatus.dirty
        End If

        If Not apd.ShortDescription = idx.apd.ShortDescription Then
            idx.apd.ShortDescription = apd.ShortDescription
            idx.status = IDXStatus.dirty
        End If

        If Not apd.LongDescription = idx.apd.LongDescription Then
            idx.apd.LongDescription = apd.LongDescription
            idx.status = IDXStatus.dirty
        End If

        If Not apd.duration = idx.apd.duration Then
            idx.apd.duration = apd.duration
            idx.status = IDXStatus.dirty
        End If


        If (apd.HD <> idx.apd.HD) Then
            idx.apd.HD = apd.HD
            idx.status = IDXStatus.dirty
        End If


        If (apd.CNID <> idx.apd.CNID) Then
            idx.apd.CNID = apd.CNID
            idx.status = IDXStatus.dirty
        End If

        ' CompareImages returns False when either image is Nothing, so a missing cover on either
        ' side always counts as a change.
        If Not CompareImages(apd.Cover, idx.apd.Cover) Then
            idx.apd.Cover = apd.Cover
            idx.status = IDXStatus.dirty
        End If

        ' Chapters are only compared when the new data has some. If it has none, the stored
        ' chapters are kept. A different count, or any chapter differing in title, duration or
        ' number, replaces the whole list.
        If apd.Chapters IsNot Nothing Then
            If idx.apd.Chapters Is Nothing OrElse (apd.Chapters.Length <> idx.apd.Chapters.Length) Then
                idx.apd.Chapters = apd.Chapters
                idx.status = IDXStatus.dirty
            Else
                For i As Integer = 0 To apd.Chapters.Length - 1
                    If Not (apd.Chapters(i).title = idx.apd.Chapters(i).title AndAlso apd.Chapters(i).duration = idx.apd.Chapters(i).duration AndAlso apd.Chapters(i).number = idx.apd.Chapters(i).number) Then
                        idx.apd.Chapters = apd.Chapters
                        idx.status = IDXStatus.dirty
                        Exit For
                    End If
                Next
            End If
        End If

        ' The key is rebuilt from the entry's current offset, length, flags and status before the
        ' entry is stored back at its own position.
        idx.key = UpdateIDXKey(idx)
        AddIndex(idx, True)

        If setLV Then
            ' Assumes a row is selected, and refreshes the first selected row's snapshot.
            theForm.lvMovies.SelectedItems(0).Tag = idx
        End If
    End Sub
#End Region

#Region "Refresh Movie by Filename"
    ''' <summary>
    ''' Re-reads a file and refreshes its index entry. With no key given, a key is built from the
    ''' file and matched loosely, so a changed date still finds the entry by name and type. A given
    ''' key has to match exactly. A file that cannot be read is ignored.
    ''' </summary>
    Friend Sub RefreshMovie(ByVal fn As String, Optional ByVal key As String = "")
        Dim idx As IDXData
        Dim ar() As String
        Dim idxEntry As Integer

        Dim apd = ReadAP(fn)
        If apd IsNot Nothing Then
            apd.Filename = fn
            If stripParens Then
                apd.Title = RemoveParens(apd.Title)
                apd.TVShow = RemoveParens(apd.TVShow)
            End If
            If key = "" Then
                key = CreateIDXKey(apd)
                If key = "" Then
                    Exit Sub
                End If

                idxEntry = IdxContainsKey(key, True)
                If idxEntry = -1 Then
                    LogStatus("File " & fn & " isn't in database.", EventLogEntryType.Information)
                    Exit Sub
                End If

            Else
                idxEntry = IdxContainsKey(key)
                If idxEntry = -1 Then
                    LogStatus("Bad key for file " & fn & " = " & key, EventLogEntryType.Information)
                    Exit Sub
                End If
            End If

            idx = index(idxEntry)

            ar = idx.key.Split(ff)
            ' Carries the stored flags (key field 3) into the freshly read data. Option Strict Off
            ' converts the text to a number here.
            apd.flags = ar(3)

            RefreshMovie(apd, idx, False)
        End If

    End Sub
#End Region

#Region "clear display"
    Friend Sub ClearDisplay()

        ' decoding is held True while the fields are blanked and reset to False at the end.
        decoding = True
        theForm.tbTitle.Text = ""
        theForm.tbFilename.Text = ""
        theForm.tbDuration.Text = ""
        theForm.tbArtists.Text = ""
        theForm.tbDate.Text = ""
        theForm.tbRating.Text = ""
        theForm.tbGenre.Text = ""
        theForm.lblCoverDimensions.Text = ""
        theForm.tbShortDescription.Text = ""
        theForm.tbLongDescription.Text = ""
        theForm.tbCNID.Text = ""
        theForm.cmbHD.SelectedIndex = -1
        theForm.tbKind.Text = ""
        theForm.tbShow.Text = ""
        theForm.tbSeason.Text = ""
        theForm.tbEpisode.Text = ""
        theForm.tbEpisodeID.Text = ""
        theForm.tbTVNetwork.Text = ""
        theForm.tbDirector.Text = ""
        theForm.tbProducer.Text = ""
        theForm.tbScreenWriter.Text = ""
        theForm.tbCast.Text = ""
        theForm.dgvChapters.Rows.Clear()

        If theForm.pbCover IsNot Nothing Then theForm.pbCover.Image = Nothing
        decoding = False

    End Sub
#End Region

#Region "DecodeApd"
    ''' <summary>
    ''' Fills the detail fields from one record, and does nothing unless exactly one row is
    ''' selected. Dates show only their first four characters. Season records (VirtualTVShow) leave
    ''' filename, duration and chapters untouched.
    ''' </summary>
    Friend Sub DecodeApd(ByVal apd As APData)

        If theForm.lvMovies.SelectedItems.Count <> 1 Then Exit Sub

        theForm.tbTitle.Text = FixSpecialCharacters(apd.Title)
        theForm.tbArtists.Text = FixSpecialCharacters(apd.Actors)
        If apd.MovieDate IsNot Nothing AndAlso apd.MovieDate.Length > 3 Then
            theForm.tbDate.Text = apd.MovieDate.Substring(0, 4)
        Else
            theForm.tbDate.Text = apd.MovieDate
        End If
        theForm.tbRating.Text = apd.Rating
        theForm.tbGenre.Text = apd.Genre
        If apd.Cover IsNot Nothing Then
            theForm.pbCover.Image = apd.Cover
            theForm.lblCoverDimensions.Text = apd.Cover.Width & " x " & apd.Cover.Height
        Else
            theForm.pbCover.Image = Nothing
            theForm.lblCoverDimensions.Text = ""
        End If
        theForm.tbShortDescription.Text = FixSpecialCharacters(apd.ShortDescription)
        theForm.tbLongDescription.Text = FixSpecialCharacters(apd.LongDescription)
        If apd.HD Then
            theForm.cmbHD.SelectedIndex = 0
        Else
            theForm.cmbHD.SelectedIndex = 1
        End If

        theForm.tbCNID.Text = apd.CNID
        theForm.tbKind.Text = apd.Kind
        theForm.tbDirector.Text = FixSpecialCharacters(apd.Director)
        theForm.tbShow.Text = FixSpecialCharacters(apd.TVShow)
        ' A season or episode of 0 leaves the box as it was, and ClearDisplay empties it.
        If Not apd.TVSeason = 0 Then theForm.tbSeason.Text = apd.TVSeason
        If Not apd.TVEpisode = 0 Then theForm.tbEpisode.Text = apd.TVEpisode
        theForm.tbTVNetwork.Text = apd.TVNetwork
        theForm.tbDirector.Text = FixSpecialCharacters(apd.Director)
        theForm.tbProducer.Text = FixSpecialCharacters(apd.Producer)
        theForm.tbCast.Text = FixSpecialCharacters(apd.Cast)
        theForm.tbScreenWriter.Text = FixSpecialCharacters(apd.Screenwriter)

        If Not apd.VirtualTVShow Then
            decoding = True
            theForm.tbFilename.Text = apd.Filename
            decoding = False

            ' Shows hours and minutes without leading zeros. For example, 01:35:20 trims to
            ' "1:35:20" and drops ":20" to give "1:35". 00:45:10 trims to ":45:10", gets a leading
            ' "0", and shows "0:45".
            If apd.duration.TotalSeconds <> 0 Then
                Dim ds As String
                ds = apd.duration.ToString.TrimStart("0")
                If ds.Substring(0, 1) = ":" Then ds = "0" & ds
                If ds.Length > 3 Then
                    ds = ds.Substring(0, ds.Length - 3)
                End If
                theForm.tbDuration.Text = ds
            Else
                theForm.tbDuration.Text = ""
            End If

            theForm.dgvChapters.Rows.Clear()
            If Not apd.Chapters Is Nothing Then
                Dim cd As chapterData
                For Each cd In apd.Chapters
                    theForm.dgvChapters.Rows.Add(cd.number, cd.title, cd.duration)
                Next
                theForm.dgvChapters.Sort(theForm.dgvChapters.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            End If
        End If

        ' Correct Episode label for each show type...
        If allSeasonEpisodes OrElse apd.Kind <> tvShow Then
            ' In this mode a season record's episode field holds the number of episodes, and the
            ' label changes to match.
            theForm.lblEpisodes.Text = "Episode #"
            theForm.tbEpisodeID.Text = FixSpecialCharacters(apd.TVEpisodeID)
        Else
            theForm.lblEpisodes.Text = "# of Episodes"
            theForm.tbEpisodeID.Text = ""
        End If
    End Sub
#End Region

#Region "delete temp pix"
    ''' <summary>
    ''' Deletes the temporary artwork files in the current directory. The first failure stops the
    ''' loop, and the log names the file it stopped at.
    ''' </summary>
    Friend Sub DeleteTempPix()
        Dim flist() As String
        Dim fi As String = ""
        Try
            flist = Directory.GetFiles(Directory.GetCurrentDirectory, "temppix_artwork_*.*")
            For Each fi In flist
                File.Delete(fi)
            Next
        Catch ex As Exception
            LogError("Failed deleting temporary cover art file " & fi & ".  Error = " & ex.Message)
        End Try
    End Sub
#End Region

#Region "read iTun Movi atom"
    ''' <summary>
    ''' Reads the cast, director, producer and screenwriter lists from the plist XML in s. After
    ''' each key element the reader steps onto its text, and a known name hands the following array
    ''' to GetITunArray, which appends every value followed by ", ". The trailing ", " is removed at
    ''' the end. For example, "A, B, " becomes "A, B". A parse error leaves apd unchanged.
    ''' </summary>
    Friend Sub ReadITUNAtom(ByVal s As String, ByVal apd As APData)
        Dim cast As New StringBuilder
        Dim director As New StringBuilder
        Dim producer As New StringBuilder
        Dim screenwriter As New StringBuilder

        Dim sr As New System.IO.StringReader(s)
        Dim xr As New XmlTextReader(sr)

        Try
            While xr.Read

                Select Case xr.Name
                    Case "key"
                        ' Steps from the key element onto its text node, whose Value is the key
                        ' name.
                        xr.Read()
                        Select Case xr.Value
                            Case "cast"
                                GetITunArray(xr, cast)
                            Case "directors"
                                GetITunArray(xr, director)
                            Case "producers"
                                GetITunArray(xr, producer)
                            Case "screenwriters"
                                GetITunArray(xr, screenwriter)
                            Case Else
                        End Select

                    Case "plist"
                        ' The closing plist tag ends parsing, so anything after the document is
                        ' ignored.
                        If xr.NodeType = XmlNodeType.EndElement Then Exit While
                End Select
            End While
        Catch ex As Exception
            LogError("Error reading ITunMOVI atom: " & ex.Message)
            Exit Sub
        End Try

        If cast.Length > 2 Then apd.Cast = cast.Remove(cast.Length - 2, 2).ToString
        If director.Length > 2 Then apd.Director = director.Remove(director.Length - 2, 2).ToString
        If screenwriter.Length > 2 Then apd.Screenwriter = screenwriter.Remove(screenwriter.Length - 2, 2).ToString
        If producer.Length > 2 Then apd.Producer = producer.Remove(producer.Length - 2, 2).ToString
    End Sub

#End Region

#Region "fill lv"
    ''' <summary>
    ''' Rebuilds the movie list from the index. It suspends updates and clears the list, then adds
    ''' every entry that is not free, not hidden as archived (bit 128) and, when a kind filter is
    ''' set, of that Kind. Then it sorts, sets the window title, resumes painting and gives the list
    ''' focus. The index is locked while it is walked.
    ''' </summary>
    Friend Sub FillLV()
        Dim idx As IDXData

        BeginUpdate(True)

        LVClear()
        decoding = True

        SyncLock syncIndex
            For Each item In index
                idx = item
                If idx.status <> IDXStatus.free Then

                    If Not (hideArchived AndAlso (idx.flags And 128)) Then
                        If parmFilterKind <> "" Then
                            ' Entries from the index file carry no loaded record, so the record is
                            ' read first to learn its Kind.
                            CheckAPD(idx)
                            If idx.apd.Kind <> parmFilterKind Then Continue For
                        End If
                        AddLVItem(idx)
                    End If
                End If
            Next
        End SyncLock

        If sortList Then SortLVList()
        SetText("MovieLibrary - " & DisplayDBName)

        BeginUpdate(False)
        decoding = False

        If sortList Then SortLVList()

        SetLVFocus()

    End Sub
#End Region

#Region "ReadITunes"

    ''' <summary>
    ''' Appends the text of every string element up to the array's closing tag, each followed by ",
    ''' ". The caller removes the final separator.
    ''' </summary>
    Friend Sub GetITunArray(ByVal xr As XmlTextReader, ByVal sb As StringBuilder)

        While xr.Read
            Select Case xr.Name
                Case "string"
                    If xr.NodeType = XmlNodeType.Element Then
                        xr.Read()
                        sb.Append(xr.Value & ", ")
                    End If
                Case "array"
                    If xr.NodeType = XmlNodeType.EndElement Then Exit While
            End Select

        End While
    End Sub

#End Region

#Region "Check for updates"
    ''' <summary>
    ''' Unless forced, the check is skipped when one already ran today, or when lastCheck plus
    ''' checkForUpdateDays is still ahead. For example, a check 10 days ago with a 30-day period
    ''' exits. A stored date that cannot be parsed is logged and also exits. The lastCheck time is
    ''' only saved once the version page was read.
    ''' </summary>
    Friend Sub LookForUpdates(ByVal force As Boolean)

        Dim gwp As getWebPage
        Dim newVersion As Single
        Dim programVersion As Single
        Dim RTFVersion As Integer
        Dim RTFText As String = Nothing
        Dim s As String
        Dim lastCheck As DateTime
        Dim checkDate As DateTime

        If Not force Then
            s = GetSetting(sectionName, "lastCheck")
            If s <> "" Then
                If DateTime.TryParse(s, lastCheck) Then
                    If DateTime.Compare(Today.Date, lastCheck.Date) = 0 Then Exit Sub
                    checkDate = lastCheck.AddDays(checkForUpdateDays)
                    If DateTime.Compare(checkDate, Date.Now) > 0 Then Exit Sub
                Else
                    LogError("Bad value for lastCheck in registry: " & s)
                    Exit Sub
                End If
            End If

        End If

        Try
            programVersion = 2.09
            gwp = New getWebPage("http://www.cyvetec.com/downloads/MovieLibraryVersion.php?user=" & MyGUID & "&version=" & programVersion & "&action=MovieLibraryCheckVersion")
            If gwp.valid Then
                While gwp.Read
                    Select Case gwp.tag
                        Case "Version"
                            If gwp.value IsNot Nothing AndAlso IsNumeric(gwp.value) Then
                                RTFVersion = gwp.value
                            End If

                        Case "RTF"
                            RTFText = gwp.value

                    End Select

                End While
            Else
                LogError("Could not access version file on www.cyvetec.com.")
                Exit Sub
            End If

            ' The page gives the version in hundredths. For example, 210 becomes 2.10, which is
            ' above 2.09 and opens the update dialog. A page with no Version tag leaves 0, which
            ' never counts as newer.
            newVersion = RTFVersion / 100

            If newVersion > programVersion Then

                Dim d As New dlgCheckForUpdates
                d.lblVersion.Text = d.lblVersion.Text & newVersion.ToString("N2")

                d.rtfText.Rtf = RTFText

                If d.ShowDialog = Windows.Forms.DialogResult.Yes Then
                    InstallUpdates()
                End If
            Else
                LogStatus("Version " & programVersion.ToString("N2") & " is current", EventLogEntryType.Information)
            End If

            SaveSetting(sectionName, "lastCheck", Date.Now)
        Catch ex As Exception
            LogError("Error checking for updates: " & ex.Message)
        End Try
    End Sub
#End Region

#Region "InstallUpdates"
    ''' <summary>
    ''' Downloads the installer into a MovieLibrary folder under the user's Documents, launches it
    ''' and closes the main form. An earlier copy is deleted first. A failure in deleting, creating
    ''' or downloading the file is logged and stops before anything is launched.
    ''' </summary>
    Friend Sub InstallUpdates()

        Dim filename = "MovieLibrarySetup.msi"

        Dim updateWorker As New Process
        Dim request As WebRequest
        Dim response As WebResponse
        Dim fullResponse As FileStream
        Dim inputStream As BinaryReader
        Dim outputStream As BinaryWriter
        Dim buff(4095) As Byte
        Dim setupPath As String
        setupPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\MovieLibrary\"
        If File.Exists(setupPath & filename) Then
            Try
                File.Delete(setupPath & filename)
            Catch ex As Exception
                LogError("Error deleting " & filename & ": " & ex.Message)
                Exit Sub
            End Try
        End If
        Try
            If Not (Directory.Exists(setupPath)) Then Directory.CreateDirectory(setupPath)
            fullResponse = New FileStream(setupPath & filename, FileMode.Create)
            outputStream = New BinaryWriter(fullResponse)
        Catch ex As Exception
            LogError("Error creating " & filename & ": " & ex.Message)
            Exit Sub
        End Try

        Try
            request = WebRequest.Create("https://www.cyvetec.com/downloads/MovieLibrarySetup.msi")
            request.Method = "GET"
            response = request.GetResponse
            inputStream = New BinaryReader(response.GetResponseStream)

            ' ReadBytes returns fewer than 4096 bytes only at the end of the stream. Full blocks
            ' go through the loop and the short remainder is written after it. For example, 10000
            ' bytes are written as 4096, 4096 and 1808.
            buff = inputStream.ReadBytes(4096)
            While buff.Length = 4096
                outputStream.Write(buff, 0, 4096)
                buff = inputStream.ReadBytes(4096)
            End While
            If buff.Length <> 0 Then
                outputStream.Write(buff, 0, buff.Length)
            End If

            outputStream.Close()
            inputStream.Close()
        Catch ex As Exception
            LogError("Error downloading MovieLibrarySetup.msi: " & ex.Message)
            Exit Sub
        End Try

        updateWorker.StartInfo.FileName = setupPath & filename
        updateWorker.StartInfo.CreateNoWindow = False
        updateWorker.Start()

        mainForm.Close()

    End Sub
#End Region

#Region "log status"
    ''' <summary>
    ''' Reports an error everywhere at once: a message box unless unattended, the log file, the
    ''' error flags, a beep and the status list. DoEvents lets the status line paint even while a
    ''' long loop holds the UI thread.
    ''' </summary>
    Friend Sub LogError(ByVal ErrorString As String)

        If Not unattended Then MsgBox(ErrorString)
        If Not LogFile Is Nothing Then LogFile.WriteLine(ErrorString)
        errorFlag = True
        errorReported = True
        Beep()

        If Not theForm Is Nothing Then
            SetStatus(ErrorString)
            Application.DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' Like LogError but with no message box, no beep and no error flags.
    ''' </summary>
    Friend Sub LogStatus(ByVal ErrorString As String, Optional ByVal LogType As EventLogEntryType = EventLogEntryType.Information)

        If Not LogFile Is Nothing Then LogFile.WriteLine(ErrorString)
        If Not theForm Is Nothing Then
            SetStatus(ErrorString)
            Application.DoEvents()
        End If

    End Sub

    Friend Sub TraceLog(ByVal ErrorString As String, Optional ByVal LogType As EventLogEntryType = EventLogEntryType.Information)

        If Not LogFile Is Nothing Then LogFile.WriteLine(ErrorString)
        If Not theForm Is Nothing Then
            SetStatus(ErrorString)
            Application.DoEvents()
        End If

    End Sub
#End Region

#Region "readDatabase"
    ''' <summary>
    ''' Opens the database named by DBName and fills the list. When there is no index file, the
    ''' database is first copied to DBName.save, replacing any earlier copy. An existing index is
    ''' read by ReadIndex, which loads records lazily. Otherwise ReadDB scans every record and
    ''' builds the index file. A database that cannot be opened sets dontSave so that nothing is
    ''' written back.
    ''' </summary>
    Friend Sub ReadDatabase()

        If File.Exists(DBName) Then

            If Not File.Exists(IDXName) Then
                ' backup in a single file only
                Try
                    If File.Exists(DBName & ".save") Then File.Delete(DBName & ".save")
                    File.Copy(DBName, DBName & ".save")
                Catch ex As Exception
                    LogError("Could not save existing database.  Error = " & ex.Message & ex.StackTrace)
                    loadComplete = True
                    Exit Sub
                End Try
            End If

            Try
                fsDB = New FileStream(DBName, FileMode.Open, FileAccess.ReadWrite)
                brDB = New BinaryReader(fsDB)
                bwDB = New BinaryWriter(fsDB)
            Catch ex As IOException
                LogError("Could not open " & DBName & ".  Is MetaX or another copy of MovieLibrary running?")
                loadComplete = True
                dontSave = True
                Exit Sub
            Catch ex As Exception
                LogError("Could not open database.  Error = " & ex.Message & ex.StackTrace)
                loadComplete = True
                dontSave = True
                Exit Sub
            End Try

            database = New MovieDatabase(5000)

            ' All index structures are replaced before loading, because positions stored in byKey
            ' and byShowIndex only make sense for the list they were built with.
            index = New ArrayList
            byKey = New Hashtable
            byShowIndex = New Hashtable

            LVClear()

            If File.Exists(IDXName) Then
                ReadIndex()
            Else
                ReadDB()
            End If

            FillLV()
        Else
            LogError("Database " & DBName & " does not exist. Please open or create a database.")
            loadComplete = True
            dontSave = True
        End If

        LogStatus("Load complete", EventLogEntryType.Information)
        DBLoadComplete = True

    End Sub

    ''' <summary>
    ''' Loads the index file line by line. Entries that are free or cannot be parsed are skipped. A
    ''' repeated exact key frees the older entry. Each episode raises the episode count of its
    ''' season record. Episodes whose season has not been read yet are kept until the end, and a
    ''' season record is then found or created for them. dontSave becomes False only when everything
    ''' succeeded.
    ''' </summary>
    Friend Sub ReadIndex()

        Dim ar() As String
        Dim idxentry As Integer
        Dim idx As IDXData
        Dim key As String
        Dim virtTVIndex As Integer
        Dim eplist As New ArrayList
        Dim so As StreamReader = Nothing
        Dim tvApd As APData
        Dim idVal As String
        Dim apd As New APData

        Try
            Dim version As Integer = brDB.ReadInt32
            If version <> DBVersion Then
                If version = 8 Then
                Else
                    If MsgBox("The database is version " & version & " and the program expected version " & DBVersion & ".  Delete it?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        bwDB.Close()
                        brDB.Close()
                        fsDB.Close()
                        Try
                            File.Delete(DBName)
                        Catch ex As Exception
                            LogError("Could not delete " & DBName & ".  Error = " & ex.Message)
                        End Try
                    End If

                    dontSave = True
                    Exit Sub
                End If
            End If
            ' A version 8 file is accepted and upgraded by overwriting its header with the current
            ' version.
            If version = 8 Then
                bwDB.BaseStream.Seek(0, SeekOrigin.Begin)
                version = DBVersion
                bwDB.Write(version)
            End If

            Try
                so = New StreamReader(IDXName)
            Catch ex As Exception
                LogError("Could not open index file.")
                bwDB.Close()
                brDB.Close()
                fsDB.Close()
                dontSave = True
                Exit Sub
            End Try

            key = so.ReadLine
            ' ReadLine returns Nothing at the end of the file, which equals "" in Visual Basic, so
            ' the loop stops at the end of the file or at the first blank line.
            While key <> ""
                idx = ParseIDX(key)

                If Not idx.displayName Is Nothing AndAlso idx.status <> IDXStatus.free Then
                    ' if the entry already exists then the original is deleted and the new one added
                    idxentry = IdxContainsKey(idx.key, False)
                    If idxentry <> -1 Then
                        Dim oldidx As IDXData = index(idxentry)
                        LogStatus("Database contains older entry for " & idx.displayName & ", old entry deleted.", EventLogEntryType.Information)
                        oldidx.status = IDXStatus.free
                        oldidx.key = UpdateIDXKey(oldidx)
                        AddIndex(oldidx, True)
                    End If
                    AddIndex(idx)

                    ar = idx.key.Split(ff)
                    If ar(0) = "1" Then
                        ' tv show episode...find show entry
                        idxentry = GetVirtTVShowIndex(ar(6), ar(7))
                        ' The season record is read on first use with its count set to 0, so the
                        ' count is rebuilt only from the episodes listed. For example, three
                        ' episode lines leave it at 3.
                        If idxentry <> -1 Then
                            idx = index(idxentry)
                            If idx.apd Is Nothing Then
                                idx.apd = New APData
                                idx.apd.ReadAt(brDB, idx.apdOffset)
                                idx.apd.TVEpisode = 0
                                idx.apd.VirtualTVShow = True

                            End If
                            idx.apd.TVEpisode = idx.apd.TVEpisode + 1
                            AddIndex(idx, True)
                        Else
                            eplist.Add(idx)
                        End If
                    End If

                End If
                key = so.ReadLine
            End While

            For Each item In eplist
                idx = item

                ar = idx.key.Split(ff)

                idxentry = GetVirtTVShowIndex(ar(6), ar(7))
                If idxentry <> -1 Then
                    idx = index(idxentry)
                    CheckAPD(idx)
                    idx.apd.TVEpisode = idx.apd.TVEpisode + 1
                    idx.apd.VirtualTVShow = True
                    AddIndex(idx, True)
                Else
                    ' Create virtual tv show record
                    apd.ReadAt(brDB, idx.apdOffset)
                    tvApd = apd.Clone()
                    tvApd.VirtualTVShow = True
                    tvApd.TVEpisode = 1
                    If tvApd.TVShow IsNot Nothing Then tvApd.Title = tvApd.TVShow
                    tvApd.WriteAtEnd(bwDB)
                    idVal = CreateIDXKey(tvApd)
                    idx = ParseIDX(idVal)
                    idx.apd = tvApd
                    idx.apdOffset = tvApd.offset
                    idx.status = IDXStatus.dirty
                    idx.idxSub = virtTVIndex
                    AddIndex(idx)
                End If
            Next

            dontSave = False

        Catch ex As Exception
            LogError("Error reading index file. Database corrupt.  Error = " & ex.Message & ex.StackTrace)
            dontSave = True
        Finally
            If Not so Is Nothing Then so.Close()
            loadComplete = True
            decoding = False
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds everything from the database file alone: an Int32 version, an Int32 record count,
    ''' then records until Read returns False. A repeated item frees the older copy (flags 255) and
    ''' moves it to the end of the list, and each episode is counted in a season record made from
    ''' the first episode of that season. Afterwards every season record gets its combined flags and
    ''' is appended to the file, and CreateIDX writes the index file.
    ''' </summary>
    Friend Sub ReadDB()
        Dim origAPD As APData
        Dim virtAPD As APData
        Dim movieIndex As Integer

        Try
            Dim version As Integer = brDB.ReadInt32
            If version <> DBVersion Then
                If version = 8 Then
                Else
                    If MsgBox("The database is version " & version & " and the program expected version " & DBVersion & ".  Delete it?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        bwDB.Close()
                        brDB.Close()
                        fsDB.Close()
                        Try
                            File.Delete(DBName)
                        Catch ex As Exception
                            LogError("Could not delete " & DBName & ".  Error = " & ex.Message)
                        End Try
                    End If
                    Exit Sub
                End If
            End If
            Dim recCount As Integer
            recCount = brDB.ReadInt32
            database = New MovieDatabase(recCount)

            decoding = True

            origAPD = New APData
            While origAPD.Read(brDB)
                ' Shows progress in the window title. movieIndex holds the position returned by
                ' the previous Add, so it runs close to the number of records read.
                SetText("Reading " & movieIndex)
                Application.DoEvents()

                ' a season's own record, before or after its episodes: its entry is made again from them
                If origAPD.Kind = tvShow AndAlso origAPD.TVEpisode = 0 AndAlso origAPD.Title = origAPD.TVShow Then
                    origAPD = New APData
                    Continue While
                End If

                movieIndex = database.Contains(origAPD)
                If movieIndex <> -1 Then
                    If Not database(movieIndex).VirtualTVShow Then
                        If origAPD.Kind <> tvShow OrElse origAPD.TVEpisode <> 0 Then
                            LogStatus("Database contains older entry for " & origAPD.Title & ", old entry deleted.", EventLogEntryType.Information)
                            Dim oapd As APData = database(movieIndex)
                            RemoveLVItem(oapd)
                            database.RemoveAt(movieIndex)
                            oapd.flags = 255
                            database.Add(oapd)
                            ' the older copy no longer counts in its season
                            If oapd.Kind = tvShow Then database(database.Contains(oapd, True)).TVEpisode -= 1
                        End If
                    ElseIf origAPD.TVEpisode = 0 Then
                        ' the season's own record: its entry is made again from the episodes
                        origAPD = New APData
                        Continue While
                    End If
                End If

                ' An episode either raises its season's count or creates the season record, which
                ' starts at 1 with the show name as its title.
                If origAPD.Kind = tvShow Then
                    movieIndex = database.Contains(origAPD, True)
                    If movieIndex <> -1 Then
                        database(movieIndex).TVEpisode += 1
                    Else
                        virtAPD = origAPD.Clone()
                        virtAPD.VirtualTVShow = True
                        virtAPD.TVEpisode = 1
                        If virtAPD.TVShow IsNot Nothing Then virtAPD.Title = virtAPD.TVShow
                        database.Add(virtAPD)
                        recCount = recCount + 1
                    End If
                End If

                movieIndex = database.Add(origAPD)

                origAPD = New APData

            End While

            If version = 8 Then
                bwDB.BaseStream.Seek(0, SeekOrigin.Begin)
                version = DBVersion
                bwDB.Write(version)

            End If
            ' Season records are written only after the whole scan, so that their flags, from
            ' GetCompositeFlag, cover every episode. WriteAtEnd also gives them the offset that
            ' CreateIDX puts into their keys.
            For i = 0 To database.Count - 1
                origAPD = database(i)
                If origAPD.VirtualTVShow Then
                    GetCompositeFlag(origAPD)
                    origAPD.WriteAtEnd(bwDB)
                    database(i) = origAPD
                End If
            Next

            CreateIDX()

            dontSave = False

        Catch ex As IOException
            ' A sharing violation is recognised by the text of the exception message. Only then is
            ' it reported as another program holding the file.
            If ex.Message.Contains("because it is being used by another process.") Then
                LogError("Could not open database.  Is another copy of MovieLibrary or MetaX running?")
                mainForm.Close()
                dontSave = True
            Else
                LogError("Error reading database.  Error = " & ex.Message)
                dontSave = True
            End If

        Catch ex As Exception
            LogError("Error reading database.  Error = " & ex.Message)
            dontSave = True
            mainForm.Close()
        Finally
            decoding = False
            loadComplete = True
        End Try

    End Sub
#End Region

#Region "ReadITUNAtom"
    ''' <summary>
    ''' Variant for a stream read line by line. The first 33 characters of s are dropped, and a line
    ''' that is not longer than that is rejected. Following lines are joined up to one starting with
    ''' "&lt;/plist", or to the end of the stream. The parse is the same as the string overload, and
    ''' each joined list is passed through UnicodeToUTF8.
    ''' </summary>
    Friend Sub ReadITUNAtom(ByVal so As StreamReader, ByVal s As String, ByVal apd As APData)

        Dim s2 As New StringBuilder

        Dim cast As New StringBuilder
        Dim director As New StringBuilder
        Dim producer As New StringBuilder
        Dim screenwriter As New StringBuilder

        If s.Length > 33 Then
            s = s.Substring(33)
        Else
            LogError("Invalid string for iTun atom = " & s)
            Exit Sub
        End If

        While s IsNot Nothing
            s2.Append(s)
            If s.StartsWith("</plist") Then Exit While
            s = so.ReadLine
        End While
        s = s2.ToString

        Dim sr As New System.IO.StringReader(s)
        Dim xr As New XmlTextReader(sr)

        Try
            While xr.Read

                Select Case xr.Name
                    Case "key"
                        xr.Read()
                        Select Case xr.Value
                            Case "cast"
                                GetITunArray(xr, cast)
                            Case "directors"
                                GetITunArray(xr, director)
                            Case "producers"
                                GetITunArray(xr, producer)
                            Case "screenwriters"
                                GetITunArray(xr, screenwriter)
                            Case Else
                        End Select

                    Case "plist"
                        If xr.NodeType = XmlNodeType.EndElement Then Exit While
                End Select
            End While
        Catch ex As Exception
            LogError("Error reading ITunMOVI atom: " & ex.Message)
            Exit Sub
        End Try

        If cast.Length > 2 Then apd.Cast = UnicodeToUTF8(cast.Remove(cast.Length - 2, 2).ToString)
        If director.Length > 2 Then apd.Director = UnicodeToUTF8(director.Remove(director.Length - 2, 2).ToString)
        If screenwriter.Length > 2 Then apd.Screenwriter = UnicodeToUTF8(screenwriter.Remove(screenwriter.Length - 2, 2).ToString)
        If producer.Length > 2 Then apd.Producer = UnicodeToUTF8(producer.Remove(producer.Length - 2, 2).ToString)

    End Sub

#End Region

#Region "readPreferences"
    Friend Sub ReadPreferences()

        ' A GUID is created once and kept in the registry, and LookForUpdates sends it with each
        ' check.
        MyGUID = GetSetting("Config", "GUID")
        If MyGUID Is Nothing OrElse MyGUID = "" Then
            MyGUID = Guid.NewGuid.ToString()
            SaveSetting("Config", "GUID", MyGUID)
        End If

        If DBName = "" Then DBName = GetSetting(sectionName, "DBName")
        ' The index file sits beside the database with an .idx extension. For example,
        ' "C:\Lib\movies.db" pairs with "C:\Lib\movies.idx".
        If DBName <> "" Then IDXName = Path.GetDirectoryName(DBName) & "\" & Path.GetFileNameWithoutExtension(DBName) & ".idx"
        DBPath = GetSetting(sectionName, "DBPath")
        If DBPath = "" AndAlso DBName <> "" Then DBPath = Path.GetDirectoryName(DBName) & "\"

        Dim TempStr As String
        TempStr = GetSetting(sectionName, "CheckDays")
        ' CheckForUpdateDays, read further down, replaces this value, and sets 30 when it is
        ' absent.
        If IsNumeric(TempStr) Then checkForUpdateDays = TempStr

        lastDir = GetSetting(sectionName, "LastDir")

        TempStr = GetSetting(sectionName, "HeaderText")
        If TempStr <> "" Then headerText = TempStr

        TempStr = GetSetting(sectionName, "FontFamily")
        Dim TempStr2 As String
        ' A stored font family needs a numeric size as well. Without one, printFont keeps its
        ' initial Arial 10. With no stored family at all, the font becomes Arial 12.
        If TempStr <> "" Then
            TempStr2 = GetSetting(sectionName, "FontSize")
            If Not TempStr2 = "" And IsNumeric(TempStr2) Then
                printFont = New Font(TempStr, CInt(TempStr2))
            End If
        Else
            printFont = New Font("Arial", 12)
        End If

        TempStr = GetSetting(sectionName, "UseLongDesc")
        If TempStr <> "" AndAlso IsNumeric(TempStr) Then
            If CInt(TempStr) = 1 Then
                useLongDescription = True
            Else
                useLongDescription = False
            End If
        End If

        TempStr = GetSetting(sectionName, "StripParens")
        If TempStr <> "" Then
            stripParens = CBool(TempStr)
        End If

        TempStr = GetSetting(sectionName, "MLDroid")
        If TempStr <> "" Then
            MLDroid = CBool(TempStr)
            If MLDroid Then theForm.mnuMLDroid.Visible = True
        End If

        TempStr = GetSetting(sectionName, "MLDroidFilename")
        If TempStr <> "" Then MLDroidFileName = TempStr

        TempStr = GetSetting(sectionName, "SortList")
        If TempStr <> "" Then
            sortList = CBool(TempStr)
            If sortList Then sortDescending = False
        End If

        TempStr = GetSetting(sectionName, "AllEpisodes")
        If TempStr <> "" Then
            allSeasonEpisodes = CBool(TempStr)
        End If

        TempStr = GetSetting(sectionName, "UpdateiTunes")
        If TempStr <> "" Then
            updateiTunes = CBool(TempStr)
        End If

        TempStr = GetSetting(sectionName, "AutoITunes")
        If TempStr <> "" Then
            autoITunes = CBool(TempStr)
        End If

        TempStr = GetSetting(sectionName, "DisplayYear")
        If TempStr <> "" Then
            displayYear = CBool(TempStr)
        End If

        TempStr = GetSetting(sectionName, "CheckForUpdates")
        If TempStr <> "" Then
            checkForUpdates = CBool(TempStr)
        Else
            checkForUpdates = True
        End If

        TempStr = GetSetting(sectionName, "CheckForUpdateDays")
        If TempStr <> "" Then
            checkForUpdateDays = TempStr
        Else
            checkForUpdateDays = 30
        End If

        ' A user label fills flag slots 4 to 7 and shows the matching menu entry. Slots without a
        ' label stay Nothing.
        TempStr = GetSetting(sectionName, "Label1")
        If TempStr <> "" Then
            flagLabels(4) = TempStr
            mainForm.cmnuOpt1.Visible = True
        End If

        TempStr = GetSetting(sectionName, "Label2")
        If TempStr <> "" Then
            flagLabels(5) = TempStr
            mainForm.cmnuOpt2.Visible = True
        End If

        TempStr = GetSetting(sectionName, "Label3")
        If TempStr <> "" Then
            flagLabels(6) = TempStr
            mainForm.cmnuOpt3.Visible = True
        End If

        TempStr = GetSetting(sectionName, "Label4")
        If TempStr <> "" Then
            flagLabels(7) = TempStr
            mainForm.cmnuOpt4.Visible = True
        End If

        TempStr = GetSetting(sectionName, "Key1")
        If TempStr <> "" Then
            ' Only the first character of the stored key is used, upper-cased, as its character
            ' code.
            flagKeys(4) = AscW(TempStr.ToUpper.ToCharArray()(0))
        End If
        TempStr = GetSetting(sectionName, "Key2")
        If TempStr <> "" Then
            flagKeys(5) = AscW(TempStr.ToUpper.ToCharArray()(0))
        End If
        TempStr = GetSetting(sectionName, "Key3")
        If TempStr <> "" Then
            flagKeys(6) = AscW(TempStr.ToUpper.ToCharArray()(0))
        End If
        TempStr = GetSetting(sectionName, "Key4")
        If TempStr <> "" Then
            flagKeys(7) = AscW(TempStr.ToUpper.ToCharArray()(0))
        End If

        ' Upper-cased because NormalizeFileName compares it with upper-cased paths.
        dirRedirectFrom = GetSetting(sectionName, "DirRedirectFrom").ToUpper
        dirRedirectTo = GetSetting(sectionName, "DirRedirectTo")

        moviePlayer = GetSetting(sectionName, "MoviePlayer")

        Dim fieldString As String
        Dim fIds() As String
        Dim f As Integer
        fieldString = GetSetting(sectionName, "ExportFields")
        ' GetSetting returns "" rather than Nothing when there is no value. "" splits into a
        ' single empty entry, which IsNumeric rejects, so an absent setting adds no fields. Each
        ' number is added keyed by its own text.
        If Not fieldString Is Nothing Then

            fIds = fieldString.Split(",")
            For Each fId In fIds
                If IsNumeric(fId) Then
                    f = fId
                    exportFields.Add(f, f.ToString, Nothing, Nothing)
                End If
            Next

        End If

        TempStr = GetSetting(sectionName, "ExportEpisodes")
        Boolean.TryParse(TempStr, exportEpisodes)

        TempStr = GetSetting(sectionName, "overwrite")
        If TempStr <> "" Then
            If IsNumeric(TempStr) AndAlso CInt(TempStr) <= 2 Then
                overwrite = CInt(TempStr)
            Else
                LogError("Invalid value in registry for overwrite = " & TempStr)
            End If
        End If

        TempStr = GetSetting(sectionName, "defaultFlag")
        If TempStr <> "" Then
            ' Stored flags are taken only when they fit in a byte, which is below &H100 (256).
            If IsNumeric(TempStr) AndAlso CInt(TempStr) < &H100 Then
                defaultFlag = CByte(TempStr)
            Else
                LogError("Invalid value in registry for defaultFlag = " & TempStr)
            End If
        End If

        TempStr = GetSetting(sectionName, "ListingType")
        If TempStr <> "" AndAlso IsNumeric(TempStr) Then
            printListingType = CInt(TempStr)
        End If

        TempStr = GetSetting(sectionName, "MaxDescLines")
        If TempStr <> "" AndAlso IsNumeric(TempStr) Then
            maxDescLines = CInt(TempStr)
        End If


    End Sub
#End Region

#Region "read movie genres"
    ''' <summary>
    ''' Loads user genres, one per line, from a usergenres.DB file in a folder under the user's
    ''' Documents. Blank lines are skipped, and each genre is added keyed by its own text. A missing
    ''' file is not an error. Any other failure is logged, and the reader is closed.
    ''' </summary>
    Friend Sub ReadGenres()

        Dim reader As StreamReader = Nothing

        Try

            Dim fullPath As String

            Dim fn As String

            Dim line As String

            fullPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\MetaX\"
            fn = "usergenres.DB"

            If File.Exists(fullPath & fn) Then
                reader = New StreamReader(fullPath & fn)

                line = reader.ReadLine.Trim
                decoding = True

                Do While line IsNot Nothing
                    If Not line = "" Then
                        userGenres.Add(line, line, Nothing, Nothing)
                    End If
                    line = reader.ReadLine()
                Loop
                decoding = False

                reader.Close()

            End If
        Catch ex As Exception
            LogError("Could not read user genres database. " & ex.Message)
            If reader IsNot Nothing Then reader.Close()
        End Try

    End Sub

#End Region

#Region "Save Database"
    ''' <summary>
    ''' Only dirty entries are written. A record that still fits its slot is overwritten in place. A
    ''' record that has grown leaves its old slot marked free, at its old position, and moves to the
    ''' smallest free slot that fits, or to the end of the file. Finally every key, free ones
    ''' included, is written to the index file. For loops evaluate index.Count once, so entries
    ''' appended during the loop are not visited again.
    ''' </summary>
    Friend Sub SaveDatabase()

        Dim so As StreamWriter = Nothing

        If IDXDirty = False Then Exit Sub

        LogStatus("Saving database ...", EventLogEntryType.Information)

        Try
            If index.Count > 0 Then
                so = New StreamWriter(IDXName)

                ' each piece of dirty data must be handled appropriately
                ' can be a reuse the location case, can be a free up the location case (replace with a blank record),
                ' or can be three different cases of being just added
                Dim idx As IDXData
                Dim i As Integer
                Dim freeIdx As IDXData
                Dim apLen As Integer
                Dim newOffset As Long
                For i = 0 To index.Count - 1
                    idx = index(i)
                    If idx.status <> IDXStatus.free Then
                        If idx.status = IDXStatus.dirty Then
                            ' two possibilities...saved in place or freed up
                            CheckAPD(idx, True)
                            idx.apd.flags = idx.flags
                            apLen = GetSizeOfAPD(idx.apd)

                            If idx.apdLength >= apLen Then
                                idx.status = IDXStatus.active
                                ' can just overwrite existing record...yeah!  in place modfiication
                                idx.apd.WriteAt(bwDB, idx.apdOffset)
                                idx.key = UpdateIDXKey(idx)
                                AddIndex(idx, True)
                            Else
                                ' if there's a free spot, we'll put it there....otherwise it goes at the end
                                idx.status = IDXStatus.free
                                idx.key = UpdateIDXKey(idx)
                                AddIndex(idx, True)

                                idx.status = IDXStatus.active

                                freeIdx = GetFreeSlot(apLen)
                                ' GetFreeSlot signals that nothing fits with this value, which as
                                ' a Visual Basic literal is the Integer -1. The slot freed just
                                ' above is smaller than apLen, so it cannot be handed back.
                                If freeIdx.apdOffset = &HFFFFFFFF Then
                                    ' write at end
                                    bwDB.Seek(-1, SeekOrigin.End)
                                    newOffset = bwDB.BaseStream.Position
                                    idx.apd.WriteAtEnd(bwDB)
                                    idx.apdLength = bwDB.BaseStream.Position - newOffset - 1
                                    idx.apdOffset = idx.apd.offset
                                    idx.key = UpdateIDXKey(idx)
                                    AddIndex(idx)
                                Else
                                    ' rewrite in existing location
                                    Dim newIdx As Integer
                                    newIdx = freeIdx.idxSub

                                    ' The reused slot keeps its own length, which may be larger
                                    ' than the record. Taking the free entry's idxSub makes the
                                    ' replace below overwrite that free entry. This entry's old
                                    ' position keeps the freed copy written earlier.
                                    idx.apdOffset = freeIdx.apdOffset
                                    idx.apdLength = freeIdx.apdLength
                                    idx.apd.WriteAt(bwDB, idx.apdOffset)
                                    idx.idxSub = newIdx
                                    idx.key = UpdateIDXKey(idx)
                                    AddIndex(idx, True)
                                End If
                            End If

                        End If
                    End If
                Next

                SyncLock syncIndex
                    For Each item In index
                        idx = item
                        so.WriteLine(idx.key)
                    Next
                End SyncLock
            End If
        Catch ex As Exception
            LogError("Failed saving database.  Error = " & ex.Message & ex.StackTrace)
        Finally
            If Not so Is Nothing Then so.Close()
            ' In a Finally block, so this is logged after a failure as well.
            LogStatus("Database save complete.", EventLogEntryType.Information)
        End Try

    End Sub
#End Region

#Region "SetStatus"
    Public Delegate Sub SetStatusCallback(ByRef statusText As String)
    ''' <summary>
    ''' Appends a line to the status list and selects it, which scrolls it into view. From another
    ''' thread the call is replayed on the UI thread. Exceptions are swallowed, so a logging call
    ''' never throws.
    ''' </summary>
    Friend Sub SetStatus(ByRef statusText As String)

        Try
            If theForm.InvokeRequired Then
                Dim d As New SetStatusCallback(AddressOf SetStatus)
                theForm.Invoke(d, New Object() {statusText})
            Else
                theForm.lbStatus.Items.Add(statusText)
                theForm.lbStatus.SelectedIndex = theForm.lbStatus.Items.Count - 1
            End If
        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region "Create the IDX file"
    ''' <summary>
    ''' Writes a fresh index file from the records ReadDB collected. Freed records (flags 255)
    ''' become free entries. Every other record is cloned, tidied by FixAPD, and written and indexed
    ''' as dirty, so the next SaveDatabase writes each one back. An episode with number 0 asks the
    ''' user for its number, and the key for an accepted answer is built with the dirty status.
    ''' </summary>
    Friend Sub CreateIDX()
        Dim apd As APData
        Dim zedAdded As Boolean
        Dim idx As IDXData
        Dim zed As ZeroEpisode
        Dim key As String
        Dim sw As System.IO.StreamWriter

        Try
            sw = New StreamWriter(IDXName)
        Catch ex As Exception
            LogError("Could not create IDX file.  Error = " & ex.Message & ex.StackTrace)
            Exit Sub
        End Try

        Try
            For Each apvar In database
                apd = apvar
                zedAdded = False
                If Not apd.VirtualTVShow AndAlso apd.Kind = tvShow AndAlso apd.TVEpisode = 0 Then
                    zed = New ZeroEpisode
                    zed.tbTitle.Text = apd.Title
                    zed.tbFileName.Text = apd.Filename
                    If zed.ShowDialog() = DialogResult.OK Then
                        ' read in full, so SaveDatabase writes the number rather than reading the record again
                        apd.ReadAt(brDB, apd.offset, True)
                        apd.TVEpisode = zed.tbEpisode.Text
                        zedAdded = True
                    End If
                End If

                ' With zedAdded the key carries the dirty status, so the entered episode number is
                ' saved with the record.
                key = CreateIDXKey(apd, zedAdded)
                If key <> "" Then

                    idx = ParseIDX(key)

                    If apd.flags = 255 Then
                        idx.status = IDXStatus.free
                        idx.key = UpdateIDXKey(idx)
                        AddIndex(idx)

                        sw.WriteLine(idx.key)
                    Else
                        idx.apd = apd.Clone

                        If Not idx.displayName = vbNullString Then
                            FixAPD(idx.apd)

                            idx.status = IDXStatus.dirty
                            idx.key = UpdateIDXKey(idx)
                            sw.WriteLine(idx.key)

                            AddIndex(idx)
                        End If
                    End If
                End If

            Next

        Catch ex As Exception
            LogError("Error creating IDX file.  Error = " & ex.Message & ex.StackTrace)
        Finally
            sw.Close()
        End Try
    End Sub
#End Region

#Region "check APD"
    ''' <summary>
    ''' Loads an entry's record on demand. With no record, it reads one from apdOffset, partly or in
    ''' full. A record that is already fully read is left alone. A partial record is read again when
    ''' fullRead is asked for. A season keeps its in-memory episode count across that re-read,
    ''' because the count is rebuilt while loading rather than read from disk. ByRef puts the loaded
    ''' record into the caller's variable, and storing it back into index is the caller's job.
    ''' </summary>
    Friend Sub CheckAPD(ByRef idx As IDXData, Optional ByVal fullRead As Boolean = False)
        Dim TVEpisode As Integer

        If idx.apd Is Nothing Then
            idx.apd = New APData
            idx.apd.ReadAt(brDB, idx.apdOffset, fullRead)
        Else
            If idx.apd.ReadInFull Then Exit Sub

            If fullRead Then
                If idx.key.StartsWith("2") Then TVEpisode = idx.apd.TVEpisode
                idx.apd.ReadAt(brDB, idx.apdOffset, fullRead)
                If idx.key.StartsWith("2") Then idx.apd.TVEpisode = TVEpisode
            End If
        End If
    End Sub
#End Region

#Region "removeparens"
    ''' <summary>
    ''' Removes the first bracketed group from the display name, from the key string and from the
    ''' title. Only a change in the title marks the entry dirty.
    ''' </summary>
    Friend Sub RemoveParens(ByRef idx As IDXData)

        idx.displayName = RemoveParens(idx.displayName)
        idx.key = RemoveParens(idx.key)

        Dim compStr = idx.apd.Title
        idx.apd.Title = RemoveParens(idx.apd.Title)
        If Not compStr = idx.apd.Title Then idx.status = IDXStatus.dirty

    End Sub
#End Region

#Region "fix APD"
    ''' <summary>
    ''' Tidies a record before it is indexed. A missing Kind becomes "Movie" when there is no show
    ''' name, and TV Show otherwise. ckData removes one trailing NUL from each text field and turns
    ''' "" into Nothing. Empty genre entries are dropped, for example "Drama,,Comedy" becomes
    ''' "Drama,Comedy", and a record left with no genres is logged.
    ''' </summary>
    Friend Sub FixAPD(ByRef apd As APData)

        If apd.Kind = "" Then
            If apd.TVShow = "" Then
                apd.Kind = "Movie"
            Else
                apd.Kind = tvShow
            End If
        End If

        If stripParens Then apd.Title = RemoveParens(apd.Title)

        apd.Title = ckData(apd.Title)
        apd.Kind = ckData(apd.Kind)
        apd.Director = ckData(apd.Director)
        apd.Producer = ckData(apd.Producer)
        apd.Screenwriter = ckData(apd.Screenwriter)
        apd.Cast = ckData(apd.Cast)
        apd.Actors = ckData(apd.Actors)
        apd.MovieDate = ckData(apd.MovieDate)
        apd.Rating = ckData(apd.Rating)
        apd.Genre = ckData(apd.Genre)

        If Not apd.Genre = "" Then
            Dim ar() As String = apd.Genre.Split(",")
            Dim s2 As New StringBuilder
            For Each s In ar
                If Not s = "" Then
                    s2.Append(s & ",")
                End If
            Next
            If s2.Length > 0 Then
                apd.Genre = s2.ToString.Substring(0, s2.Length - 1)
            Else
                apd.Genre = ""
                LogStatus(apd.Title & " has no genres.", EventLogEntryType.Information)
            End If
        Else
            LogStatus(apd.Title & " has no genres.", EventLogEntryType.Information)
        End If

        apd.TVShow = ckData(apd.TVShow)
        apd.TVEpisodeID = ckData(apd.TVEpisodeID)
        apd.TVNetwork = ckData(apd.TVNetwork)
        apd.ShortDescription = ckData(apd.ShortDescription)
        apd.LongDescription = ckData(apd.LongDescription)

    End Sub
#End Region

#Region "Get Shares"
    ''' <summary>
    ''' Asks WMI for the shares of the named machine and appends each share name with its local path
    ''' to shares, which RemoteNameToLocalName reads. Connect raises an exception when the machine
    ''' cannot be reached, and it is not caught here.
    ''' </summary>
    Friend Sub GetShares(ByVal Machine As String)
        Dim mScope As ManagementScope
        Dim mQuery As ObjectQuery
        Dim mSearcher As ManagementObjectSearcher
        Dim mCollection As ManagementObjectCollection
        Dim mObject As ManagementObject
        Dim shareObj As shareData

        mScope = New ManagementScope("\\" & Machine & "\root\cimv2")
        mScope.Connect()
        mQuery = New ObjectQuery("select * from Win32_Share")

        mSearcher = New ManagementObjectSearcher(mScope, mQuery)
        mCollection = mSearcher.Get()

        For Each mObject In mCollection
            shareObj = New shareData
            shareObj.remoteName = mObject.Item("name")
            shareObj.localName = mObject.Item("path")
            shares.Add(shareObj)
        Next
    End Sub
#End Region

#Region "OpenStartupFile"
    Friend Sub OpenStartupFile()

        Dim mp4FileHandle As IntPtr
        Dim vbMP4T As New MP4V2Wrapper.VBMP4Tags

        Try
            MP4V2Wrapper.VBMP4TagsAlloc()
            MP4V2Wrapper.VBMP4TagsFetch(vbMP4T, mp4FileHandle)
            MP4V2Wrapper.VBMP4TagsFree(vbMP4T)

            MP4V2Wrapper.MP4Close(mp4FileHandle)
        Catch ex As Exception
            MsgBox("Reading file failed.  Error = " & ex.Message)
        End Try

    End Sub
#End Region

#Region "FreeAPD"
    ''' <summary>
    ''' Clears Cover and Chapters on the APData object itself, so every IDXData copy that refers to
    ''' it loses them, then drops this copy's reference.
    ''' </summary>
    Friend Sub FreeAPD(ByVal idx As IDXData)
        idx.apd.Cover = Nothing
        idx.apd.Chapters = Nothing
        idx.apd = Nothing
    End Sub
#End Region

#Region "CheckData"
    ''' <summary>
    ''' Removes one trailing NUL character. For example, "Title" plus NUL gives "Title". Nothing or
    ''' "" gives Nothing.
    ''' </summary>
    Friend Function ckData(ByVal s As String) As String

        If s <> "" Then
            If s.ToCharArray()(s.Length - 1) = ControlChars.NullChar Then
                Return s.Substring(0, s.Length - 1)
            Else
                Return s
            End If

        Else
            Return Nothing
        End If


    End Function
#End Region

#Region "find out if some file name is equal"
    ''' <summary>
    ''' Compares two paths. When one starts with machineName, that one is rewritten as a local path
    ''' and the comparison is repeated. The loop ends once neither starts with the machine name.
    ''' With Option Compare Text, = ignores case, while StartsWith does not.
    ''' </summary>
    Friend Function FileNamesMatch(ByVal fn1 As String, ByVal fn2 As String) As Boolean
        If machineName Is Nothing OrElse fn1 Is Nothing OrElse fn2 Is Nothing Then Return False

        Do
            If fn1 = fn2 Then Return True

            If fn1.StartsWith(machineName) Then
                fn1 = RemoteNameToLocalName(fn1)
            ElseIf fn2.StartsWith(machineName) Then
                fn2 = RemoteNameToLocalName(fn2)
            Else
                Exit Do
            End If

        Loop

        Return False
    End Function
#End Region

#Region "convert a remote filename to a local filename"
    ''' <summary>
    ''' Drops machineName plus one separator, then replaces a leading share name with that share's
    ''' local path. For example, with machineName "\\BOX" and a share Movies at D:\Media,
    ''' "\\BOX\Movies\a.m4v" becomes "D:\Media\a.m4v". Without a matching share, only the file name
    ''' is returned.
    ''' </summary>
    Friend Function RemoteNameToLocalName(ByVal fn As String) As String
        Dim sd As shareData
        fn = fn.Substring(machineName.Length + 1)

        For Each shdObj In shares
            sd = shdObj
            If fn.StartsWith(sd.remoteName) Then
                Return sd.localName & "\" & fn.Substring(sd.remoteName.Length + 1)
            End If
        Next
        Return Path.GetFileName(fn)
    End Function
#End Region

#Region "GetFreeSlot"
    ''' <summary>
    ''' Best fit: returns the smallest free entry whose length is at least len. For example, free
    ''' slots of 400, 320 and 500 bytes and a length of 300 give the 320 slot. When none fits, the
    ''' returned entry carries the &amp;HFFFFFFFF offset that SaveDatabase checks for.
    ''' </summary>
    Friend Function GetFreeSlot(ByVal len As Integer) As IDXData
        Dim free As IDXData
        Dim idxEntry As Integer
        Dim minSize As Integer = Integer.MaxValue

        For i = 0 To index.Count - 1
            free = index(i)
            If free.status = IDXStatus.free AndAlso free.apdLength >= len Then
                If free.apdLength < minSize Then
                    minSize = free.apdLength
                    idxEntry = i
                End If
            End If
        Next

        If minSize = Integer.MaxValue Then
            free.apdOffset = &HFFFFFFFF
        Else
            free = index(idxEntry)
        End If
        Return free
    End Function
#End Region

#Region "compare images"
    ''' <summary>
    ''' Two images are equal only when both exist, have the same size, and save to identical bytes
    ''' in their own raw formats.
    ''' </summary>
    Friend Function CompareImages(ByVal i1 As Image, ByVal i2 As Image) As Boolean

        If i1 Is Nothing OrElse i2 Is Nothing OrElse i1.Size <> i2.Size Then Return False

        Dim x As Integer

        Dim b1() As Byte = Nothing
        Dim b2() As Byte = Nothing

        Dim s As New IO.MemoryStream
        i1.Save(s, i1.RawFormat)
        b1 = s.ToArray

        s.Close()

        s = New IO.MemoryStream
        i2.Save(s, i2.RawFormat)
        b2 = s.ToArray

        If b1.Length <> b2.Length Then Return False

        For x = 0 To b1.Length - 1
            If b1(x) <> b2(x) Then Return False
        Next

        Return True

    End Function
#End Region

#Region "CheckValues"
    ''' <summary>
    ''' Returns the codes of missing or invalid fields, as positions in badFieldNames. Show, season
    ''' and episode are checked only for TV episodes, and code 2 means the file does not exist on
    ''' disk.
    ''' </summary>
    Friend Function CheckValues(ByVal apd As APData) As Collection
        Dim Errors As New Collection

        If apd.Title = "" Then Errors.Add(0)
        If apd.Filename = "" Then Errors.Add(1)
        If Not File.Exists(apd.Filename) Then Errors.Add(2)
        If apd.Kind = "" Then Errors.Add(3)
        If apd.MovieDate = "" Then Errors.Add(4)
        If apd.Rating = "" Then Errors.Add(5)
        If apd.Genre = "" Then Errors.Add(6)
        If apd.Kind = tvShow Then
            If apd.TVShow = "" Then Errors.Add(7)
            If apd.TVSeason = 0 Then Errors.Add(8)
            If apd.TVEpisode = 0 Then Errors.Add(9)
        End If
        If apd.ShortDescription = "" Then Errors.Add(10)
        If apd.LongDescription = "" Then Errors.Add(11)
        If apd.Cover Is Nothing Then Errors.Add(12)
        If apd.duration.TotalSeconds = 0 Then Errors.Add(13)
        Return Errors

    End Function
#End Region

#Region "Get Size of APD"
    ''' <summary>
    ''' Measures a record by serialising it into memory. Write may move apd.offset, so the saved
    ''' value is put back, and measuring leaves the record's file position unchanged.
    ''' </summary>
    Friend Function GetSizeOfAPD(ByVal apd As APData) As Integer
        Dim sw As System.IO.BinaryWriter
        Dim currOffset As Long
        Dim currLength As Integer

        Dim strm As New System.IO.MemoryStream
        sw = New System.IO.BinaryWriter(strm)
        currOffset = apd.offset
        apd.Write(sw)
        apd.offset = currOffset
        currLength = strm.Length
        sw.Close()
        strm.Close()

        Return currLength
    End Function
#End Region

#Region "RemoveParens"
    ''' <summary>
    ''' Removes only the first (...) group, or when there is none the first [...] group, and trims
    ''' the ends. For example, "Alien (1979)" gives "Alien", and "A (x) B (y)" gives "A  B (y)". A
    ''' closing mark before its opening mark removes nothing.
    ''' </summary>
    Friend Function RemoveParens(ByVal s As String) As String
        Dim i As Integer
        Dim j As Integer

        If Not s = "" Then
            i = s.IndexOf("(")
            If i <> -1 Then
                j = s.IndexOf(")")
                If j > i Then
                    Return (s.Substring(0, i) & s.Substring(j + 1)).Trim
                End If
            End If

            i = s.IndexOf("[")
            If i <> -1 Then
                j = s.IndexOf("]")
                If j > i Then
                    Return (s.Substring(0, i) & s.Substring(j + 1)).Trim
                End If
            End If
        End If
        Return s
    End Function
#End Region

#Region "GetKey"
    ''' <summary>
    ''' Builds a key in the layout described for ff. For example, a movie "Alien" dated 1979-05-25
    ''' at offset 1024, 300 bytes long with flags 8, gives "0 ff 1024 ff 300 ff 8 ff 0 ff 1979-05-25
    ''' ff Alien". VirtualTVShow is tested first, so a season record is type 2 whatever its Kind.
    ''' Music videos share type 0 with movies. Any other Kind returns "".
    ''' </summary>
    Friend Function CreateIDXKey(ByVal apd As APData, Optional ByVal dirty As Boolean = False) As String

        Dim keyName As String
        Dim sb As StringBuilder
        Dim apdLength As Integer = GetSizeOfAPD(apd)

        If dirty Then
            sb = New StringBuilder(ff & apd.offset & ff & apdLength & ff & apd.flags & ff & IDXStatus.dirty & ff)
        Else
            sb = New StringBuilder(ff & apd.offset & ff & apdLength & ff & apd.flags & ff & IDXStatus.active & ff)
        End If

        If apd.MovieDate = "" Then
            ' A record without a date gets this fixed date text, so field 5 is never empty.
            sb.Append("2009-09-09" & ff)
        Else
            sb.Append(apd.MovieDate & ff)
        End If

        If apd.VirtualTVShow Then

            sb.Insert(0, "2")
            If (apd.TVShow = "") Then
                keyName = "Unknown"
            Else
                keyName = apd.TVShow.Trim
            End If

            sb.Append(keyName & ff & apd.TVSeason)

        ElseIf apd.Kind = "Movie" Then

            sb.Insert(0, "0")
            If (apd.Title = "") Then
                keyName = "Unknown"
            Else
                keyName = apd.Title.Trim
            End If

            sb.Append(keyName)
        ElseIf apd.Kind = tvShow Then
            sb.Insert(0, "1")
            If (apd.TVShow = "") Then
                keyName = "Unknown"
            Else
                keyName = apd.TVShow.Trim
            End If

            sb.Append(keyName & ff & apd.TVSeason & ff & apd.TVEpisode)

        ElseIf apd.Kind = "Music Video" Then

            sb.Insert(0, "0")
            If (apd.Title = "") Then
                keyName = "Unknown"
            Else
                keyName = apd.Title.Trim
            End If

            sb.Append(keyName)

        Else
            LogError("Invalid value for apd kind")
            Return ""
        End If

        Return sb.ToString
    End Function

#End Region

#Region "Update Index Key"
    ''' <summary>
    ''' Rewrites fields 1 to 4 (offset, length, flags, status) from the entry's own values, and
    ''' keeps the type, date, name, season and episode. The status is written as its number, which
    ''' ParseIDX needs to read it back.
    ''' </summary>
    Friend Function UpdateIDXKey(ByVal idx As IDXData) As String
        Dim fields() As String
        Dim sb As New StringBuilder
        fields = idx.key.Split(ff)
        fields(1) = idx.apdOffset
        fields(2) = idx.apdLength
        fields(3) = idx.flags.ToString
        fields(4) = idx.status
        For Each s In fields
            sb.Append(s & ff)
        Next
        sb.Remove(sb.Length - 1, 1)
        Return sb.ToString
    End Function
#End Region

#Region "Create DisplayName"
    ''' <summary>
    ''' Builds the text shown in the list. It needs numeric fields 1 to 4. The date is parsed, and
    ''' failing that a plain year above 1900 is used. When the text is not numeric at all, the
    ''' default DateTime (year 1) is used. With displayYear on, an episode "Lost" from 2004 reads
    ''' "Lost (2004)  Season 1 Episode 3". A field count that does not fit the type gives Nothing.
    ''' </summary>
    Friend Function CreateIDXDisplayName(ByVal key As String) As String
        Dim date1 As DateTime
        Dim fields() As String
        Dim displayName As String
        Dim epstring As String

        ' build the display name
        fields = key.Split(ff)
        If Not IsNumeric(fields(1)) OrElse Not IsNumeric(fields(2)) OrElse Not IsNumeric(fields(3)) OrElse Not (IsNumeric(fields(4))) Then
            LogError("Bad index entry: " & key)
            Return Nothing
        End If

        If Not DateTime.TryParse(fields(5), date1) Then
            If IsNumeric(fields(5)) Then
                Dim yr = CInt(fields(5))
                If yr > 1900 AndAlso yr <= DateTime.MaxValue.Year Then
                    date1 = New DateTime(yr, 9, 9)
                Else
                    date1 = New DateTime(2009, 9, 9)
                End If
            End If
        End If
        If displayYear Then
            epstring = " (" & date1.Year & ") "
        Else
            epstring = ""
        End If
        ' movies have the following fields...type year title
        Select Case fields(0)
            Case "0", "3"
                If fields.Length = 7 Then
                    displayName = fields(6) & epstring
                Else
                    LogError("Invalid index entry: " & key.Replace(ff, ", "))
                    displayName = Nothing
                End If

            Case "1"
                If fields.Length = 9 Then
                    displayName = fields(6) & epstring & " Season " & fields(7) & " Episode " & fields(8)
                Else
                    LogError("Invalid index entry: " & key.Replace(ff, ", "))
                    displayName = Nothing
                End If

            Case "2"
                If fields.Length = 8 Then
                    displayName = fields(6) & epstring & " Season " & fields(7)
                Else
                    LogError("Invalid index entry: " & key.Replace(ff, ", "))
                    displayName = Nothing
                End If

            Case Else
                LogError("Invalid type in index record: " & fields(0))
                displayName = Nothing
        End Select

        Return displayName
    End Function
#End Region

#Region "ParseIDX"
    ''' <summary>
    ''' Turns an index file line into an entry. Option Strict Off converts offset, length, flags and
    ''' status from their text, and the display name is rebuilt from the key.
    ''' </summary>
    Friend Function ParseIDX(ByVal key As String) As IDXData
        Dim fields() As String
        Dim idx As IDXData

        ' build the display name
        fields = key.Split(ff)
        If Not IsNumeric(fields(1)) OrElse Not IsNumeric(fields(2)) OrElse Not IsNumeric(fields(3)) OrElse Not (IsNumeric(fields(4))) Then
            LogError("Bad index entry: " & key)
            idx.displayName = Nothing
        End If

        idx.key = key
        idx.apdOffset = fields(1)
        idx.apdLength = fields(2)
        idx.flags = fields(3)
        idx.status = fields(4)

        idx.displayName = CreateIDXDisplayName(idx.key)

        Return idx
    End Function
#End Region

#Region "IsSeasonEpisode"
    Friend Function IsSeasonEpisode(ByVal virtIDX As IDXData, ByVal realIDX As IDXData) As Boolean
        ' this only works for TV episode items and virtual TV show items
        ' it checks to see if the realIDX is one of the episode associated with the virtIDX
        Dim fields() As String
        Dim s1 As String
        Dim s2 As String

        If realIDX.status = IDXStatus.free Then Return False

        fields = realIDX.key.Split(ff)
        If fields(0) <> "1" Then Return False

        s1 = fields(6)
        s2 = fields(7)

        fields = virtIDX.key.Split(ff)

        If s1 = fields(6) AndAlso s2 = fields(7) Then Return True

        Return False

    End Function
#End Region

#Region "LVItoIDX"
    ''' <summary>
    ''' List items carry copies of entries that may be out of date. This takes the current entry
    ''' from index at the copy's idxSub, loads its full record, stores it back and returns it.
    ''' Callers should go through here rather than use a tag directly.
    ''' </summary>
    Friend Function LVItoIDX(ByRef tag As Object) As IDXData
        Dim lvIDX As IDXData
        Dim i As Integer


        lvIDX = tag
        i = lvIDX.idxSub
        If i < index.Count Then
            lvIDX = index(lvIDX.idxSub)
        End If

        CheckAPD(lvIDX, True)
        index(lvIDX.idxSub) = lvIDX
        Return lvIDX
    End Function
#End Region

#Region "get virt tv show Index"
    Friend Function GetVirtTVShowIndex(ByVal showName As String, ByVal seasonNum As String) As Integer

        ' Built the same way as the byShowIndex keys in AddIndex: show name, ff, season number.
        Dim key As String = showName & ff & seasonNum

        If byShowIndex.Contains(key) Then
            Return CInt(byShowIndex(key))
        Else
            Return -1
        End If
    End Function
#End Region

#Region "idx contains key"
    ''' <summary>
    ''' Finds the entry for a key among the entries that share its name (field 6), comparing only
    ''' keys with the same field count. Movies match on type plus the same date or the same first
    ''' four characters. Seasons match on season, and episodes on season and episode. Free entries
    ''' are skipped. With close set, a movie with the right name and a different year can still be
    ''' returned: a single candidate directly, otherwise the first candidate.
    ''' </summary>
    Friend Function IdxContainsKey(ByVal key As String, Optional ByVal close As Boolean = False) As Integer

        Dim ar() As String
        Dim ar2() As String
        Dim i As Integer
        Dim idx As IDXData
        Dim ret As Integer
        Dim al As New ArrayList
        Dim indxArray() As IDXData = Nothing
        Dim idxArray() As Integer
        Dim x As Integer
        Dim pos As Integer

        ar = key.Split(ff)
        If ar.Length < 7 Then
            LogError("Invalid key: " & key)
            Return -1
        End If

        ' Only the year of the searched date is kept. For example, "1979-05-25" becomes "1979",
        ' which matches a stored "1979-01-01".
        If ar(5).Length >= 4 Then
            ar(5) = ar(5).Substring(0, 4)
        End If

        If Not byKey.Contains(ar(6)) Then Return -1
        idxArray = byKey(ar(6))

        Dim idxentry As Integer
        ReDim Preserve indxArray(idxArray.Length - 1)
        i = 0

        Try
            For Each idxentry In idxArray
                indxArray(i) = index(idxentry)
                i += 1
            Next
        Catch ex As Exception
            i += 1
        End Try

        pos = -1
        For Each idx In indxArray
            pos += 1
            If idx.status = IDXStatus.free Then
                Continue For
            End If

            ar2 = idx.key.Split(ff)
            If ar.Length = ar2.Length Then
                Select Case ar.Length
                    Case 7
                        If ar(0) = ar2(0) AndAlso ar(6) = ar2(6) Then
                            If ar(5) = ar2(5) OrElse (ar2(5).Length >= 4 AndAlso ar(5) = ar2(5).Substring(0, 4)) Then
                                Return idxArray(pos)
                            Else
                                al.Add(idxArray(pos))
                            End If
                        End If
                    Case 8
                        If ar(0) = ar2(0) AndAlso ar(6) = ar2(6) AndAlso ar(7) = ar2(7) Then
                            Return idxArray(pos)
                        End If
                    Case 9
                        If ar(0) = ar2(0) AndAlso ar(6) = ar2(6) AndAlso ar(7) = ar2(7) AndAlso ar(8) = ar2(8) Then
                            Return idxArray(pos)
                        End If
                    Case Else
                        LogError("Invalid key: " & key.Replace(ff, ","))
                End Select
            End If
        Next

        If Not close Then Return -1

        If al.Count = 1 Then Return al(0)

        If al.Count > 0 Then
            For Each x In al
                idx = index(x)
                ar2 = idx.key.Split(ff)
                If ar(5).Substring(0, 4) = ar2(5).Substring(0, 4) Then
                    ret = x
                    Return ret
                End If
            Next
            Return al(0)
        End If

        Return -1

    End Function
#End Region

#Region "get LVI"
    ''' <summary>
    ''' Linear search for the first row whose text equals the entry's display name.
    ''' </summary>
    Friend Function GetLVI(ByVal idx As IDXData) As ListViewItem

        Dim lvi As ListViewItem
        For Each lvi In theForm.lvMovies.Items
            If lvi.Text = idx.displayName Then Return lvi
        Next

        Return Nothing
    End Function
#End Region

#Region "FixSpecialCharacters"
    ''' <summary>
    ''' Replaces each three-character sequence that starts with "â€". A third character "™" gives an
    ''' apostrophe, and a third character of a double quote gives a double quote. The scan only
    ''' checks positions that still have two characters after them. For example, "Don" then "â€™"
    ''' then "t" gives "Don't". Strings without "â€" are returned unchanged.
    ''' </summary>
    Friend Function FixSpecialCharacters(ByVal s As String) As String
        Dim ca() As Char
        Dim ca2() As Char = Nothing
        Dim x As Integer
        Dim j As Integer

        If Not (s Is Nothing) AndAlso s.Contains("â€") Then
            ca = s.ToCharArray
            ReDim ca2(s.Length - 1)

            For x = 0 To s.Length - 3
                If ca(x) = "â" AndAlso ca(x + 1) = "€" Then
                    If ca(x + 2) = "™" Then
                        ca2(j) = "'"
                    ElseIf ca(x + 2) = """" Then
                        ca2(j) = """"
                    End If
                    x = x + 2
                Else
                    ca2(j) = ca(x)
                End If
                j += 1
            Next
        Else
            Return s
        End If
        ' what follows the last sequence is copied as it is: none, one or two characters
        While x < s.Length
            ca2(j) = ca(x)
            j += 1
            x += 1
        End While

        Return New String(ca2, 0, j)
    End Function
#End Region

#Region "FindTempPix"
    ''' <summary>
    ''' Returns the first temporary artwork file in DBPath, or "" when there is none.
    ''' </summary>
    Friend Function GetArtworkFilename() As String
        Dim fa() As String
        fa = Directory.GetFiles(DBPath, "temppix_artwork_1.*")
        If fa.Length > 0 Then Return fa(0)
        Return ""
    End Function
#End Region

#Region "GetFlagIndex"
    ''' <summary>
    ''' Only the user-defined labels in slots 4 to 7 are searched. Any other text gives -1.
    ''' </summary>
    Friend Function GetFlagIndex(ByVal s As String) As Integer

        Dim i As Integer
        For i = 4 To 7
            If s = flagLabels(i) Then Return i
        Next
        Return -1
    End Function
#End Region

#Region "GetImageIndex"
    ''' <summary>
    ''' The image index is the lowest set flag bit. For example, flags 12 (bits 2 and 3) give 2, and
    ''' 0 gives -1, which means no image.
    ''' </summary>
    Friend Function GetImageIndex(ByVal flag As Byte) As Integer
        Dim i As Integer

        ' flag is a byte...each bit represents a different image index
        For i = 0 To 7
            If flag And (1 << i) Then
                Exit For
            End If
        Next
        If i = 8 Then i = -1
        Return i
    End Function
#End Region

#Region "GetTitleFromAPD"
    ''' <summary>
    ''' Rebuilds the list text for a record: the title, or "Show Season N" for an episode outside
    ''' allSeasonEpisodes mode, plus " (yyyy)" when the date starts with a numeric year.
    ''' </summary>
    Friend Function LVTitleFromAPD(ByVal apd As APData) As String

        Dim date1 As String
        If Not apd.MovieDate Is Nothing AndAlso apd.MovieDate.Length > 3 Then
            date1 = apd.MovieDate.Substring(0, 4)
        Else
            date1 = ""
        End If

        Dim lvtitle As String
        If allSeasonEpisodes OrElse apd.Kind <> tvShow Then
            lvtitle = apd.Title
        Else
            lvtitle = apd.TVShow & " Season " & apd.TVSeason

        End If

        If IsNumeric(date1) Then
            Return lvtitle & " (" & date1 & ")"
        Else
            Return lvtitle
        End If
    End Function
#End Region

#Region "Unicode to UTF8"
    ''' <summary>
    ''' Asc maps each character back to one byte through the ANSI code page, and the bytes are then
    ''' decoded as UTF-8. This rebuilds text whose UTF-8 bytes arrived one per character. The array
    ''' has one extra slot beyond the characters, which stays zero and is trimmed before decoding.
    ''' </summary>
    Friend Function UnicodeToUTF8(ByVal s As String) As String
        Dim ca() As Char
        Dim ba() As Byte

        ' Sure wish utf-8 was a real data type
        ca = s.ToCharArray
        ReDim ba(ca.Length)

        For i As Integer = 0 To ca.Length - 1
            ba(i) = Asc(ca(i))
        Next

        If ba(ba.Length - 1) = 0 Then
            ReDim Preserve ba(ba.Length - 2)
        End If


        Return System.Text.Encoding.UTF8.GetString(ba)
    End Function
#End Region

#Region "atomRatingToKnownRating"
    ''' <summary>
    ''' Option Compare Text makes this match ignore case, so "mpaa|pg-13|300|" still finds PG-13.
    ''' </summary>
    Friend Function atomRatingToKnownRating(ByVal s As String) As knownRatingsData
        For Each kr In knownRatings
            If s = kr.atomString Then Return kr
        Next
        Return New knownRatingsData("", "Unknown")
    End Function
#End Region

#Region "Safe UTF-8 Getbytes"
    ''' <summary>
    ''' Gives the native wrapper a NUL-terminated UTF-8 string. Nothing stays Nothing.
    ''' </summary>
    Friend Function SafeUTF8GetBytes(ByVal s As String) As Byte()
        If s Is Nothing Then Return Nothing
        Return System.Text.Encoding.UTF8.GetBytes(s & ControlChars.NullChar)
    End Function
#End Region

#Region "avail VM"

    ''' <summary>
    ''' Percentage of virtual memory still available. For example, 1.5 GB free out of 2 GB gives 75.
    ''' </summary>
    Friend Function AvailableVM() As Integer
        Dim VM As Microsoft.VisualBasic.Devices.ComputerInfo

        VM = My.Computer.Info
        Dim avail = CLng(VM.AvailableVirtualMemory)
        Dim total = CLng(VM.TotalVirtualMemory)

        Return CInt((100 * avail) / total)

    End Function

#End Region

#Region "ReadAP"
    ''' <summary>
    ''' Reads a file's tags through the native MP4 wrapper into a new record. Most text tags pass
    ''' through UnicodeToUTF8. The rating becomes its display text, a missing kind means "Movie",
    ''' and the cover art and chapters are read. The chapter durations add up to the record's
    ''' duration, for example 10:00 and 12:30 give 22:30. A file that cannot be opened gives
    ''' Nothing. A record returned from here counts as read in full.
    ''' </summary>
    Friend Function ReadAP(ByVal s As String) As APData
        Dim mp4FileHandle As IntPtr
        Dim arrImageBytes() As Byte = Nothing
        Dim apd As New APData
        Dim vbMP4T As New MP4V2Wrapper.VBMP4Tags

        Try

            mp4FileHandle = MP4V2Wrapper.MP4Read(SafeUTF8GetBytes(s))
            If mp4FileHandle = IntPtr.Zero Then
                LogError(s & " could not be opened.")
                Return Nothing
            End If

            MP4V2Wrapper.VBMP4TagsAlloc()
            MP4V2Wrapper.VBMP4TagsFetch(vbMP4T, mp4FileHandle)

        Catch ex As Exception
            LogError("Reading file failed.  Error = " & ex.Message)
            MP4V2Wrapper.MP4Close(mp4FileHandle)
            Return Nothing
        End Try

        apd.Filename = s

        If vbMP4T.name IsNot Nothing Then
            apd.Title = UnicodeToUTF8(vbMP4T.name)
        End If
        If vbMP4T.artist IsNot Nothing Then
            apd.Actors = UnicodeToUTF8(vbMP4T.artist)
        End If
        If vbMP4T.releaseDate IsNot Nothing Then
            apd.MovieDate = UnicodeToUTF8(vbMP4T.releaseDate)
        End If
        apd.Genre = vbMP4T.genre

        If vbMP4T.description IsNot Nothing Then
            apd.ShortDescription = UnicodeToUTF8(vbMP4T.description)
        End If

        If vbMP4T.contentRating IsNot Nothing Then
            Dim kr = atomRatingToKnownRating(vbMP4T.contentRating)
            apd.Rating = kr.displayString
        End If

        If vbMP4T.longDescription IsNot Nothing Then
            apd.LongDescription = UnicodeToUTF8(vbMP4T.longDescription)
        End If

        If vbMP4T.HD = 1 Then
            apd.HD = True
        Else
            apd.HD = False
        End If

        If vbMP4T.ContentID <> 0 Then
            apd.CNID = vbMP4T.ContentID
        End If

        If Not vbMP4T.kind Is Nothing Then
            apd.Kind = UnicodeToUTF8(vbMP4T.kind)
        Else
            apd.Kind = "Movie"
        End If
        If vbMP4T.tvShow IsNot Nothing Then
            apd.TVShow = UnicodeToUTF8(vbMP4T.tvShow)
        End If
        If vbMP4T.tvSeason <> 0 Then
            apd.TVSeason = vbMP4T.tvSeason.ToString
        End If
        If (vbMP4T.tvEpisodeID IsNot Nothing) Then
            apd.TVEpisodeID = UnicodeToUTF8(vbMP4T.tvEpisodeID)
        End If
        If vbMP4T.tvEpisode <> 0 Then
            apd.TVEpisode = vbMP4T.tvEpisode
        End If
        If (vbMP4T.tvNetwork IsNot Nothing) Then
            apd.TVNetwork = UnicodeToUTF8(vbMP4T.tvNetwork)
        End If

        If vbMP4T.MOVI IsNot Nothing Then
            ReadITUNAtom(UnicodeToUTF8(vbMP4T.MOVI), apd)
        End If

        ' Called with Nothing, its result is used as the byte count to allocate. The second call
        ' fills that buffer.
        Dim i As Integer = MP4V2Wrapper.VBMP4GetCoverArt(Nothing)
        If i > 0 Then
            ReDim Preserve arrImageBytes(i - 1)
            i = MP4V2Wrapper.VBMP4GetCoverArt(arrImageBytes)

            Dim memStream As New IO.MemoryStream(arrImageBytes)

            Try
                apd.Cover = New Bitmap(memStream)
            Catch ex As Exception
                LogError("Couldn't read cover art for " & s)
            End Try

        End If

        Dim cda() As MP4V2Wrapper.VBChapterData

        Try
            cda = GetChapterData(mp4FileHandle)
        Catch ex As Exception
            LogError("Couldn't read chapter information for " & s)
            cda = Nothing
        End Try

        If cda IsNot Nothing Then
            ReDim Preserve apd.Chapters(cda.Length - 1)
            i = 0
            For Each cd In cda
                apd.Chapters(i).number = cd.number
                apd.Chapters(i).title = cd.title
                apd.Chapters(i).duration = cd.duration
                apd.duration += cd.duration
                i += 1
            Next
        End If

        apd.ReadInFull = True
        If apd.Title = "" Then apd.Title = TitleFromFilename(s)

        Try
            MP4V2Wrapper.MP4Close(mp4FileHandle)
        Catch ex As Exception
            LogError("Failed reading " & s)
        End Try

        Return apd

    End Function
#End Region

#Region "TitleFromFilename"
    ''' <summary>
    ''' Keeps the text between the last backslash and the last dot. For example,
    ''' "C:\Movies\Alien.1979.m4v" gives "Alien.1979".
    ''' </summary>
    Friend Function TitleFromFilename(ByVal s As String) As String
        Dim i As Integer

        i = s.LastIndexOf("\"c)
        If i <> -1 Then s = s.Substring(i + 1)
        i = s.LastIndexOf("."c)
        If i <> -1 Then s = s.Substring(0, i)
        Return s
    End Function
#End Region

#Region "get GUID"
    ''' <summary>
    ''' Looks for the program's Software subkey under the current user, then under the local
    ''' machine, and creates it under the current user when neither exists. A GUID value is created
    ''' and stored there when it is missing or empty.
    ''' </summary>
    Friend Function GetGUID() As String

        Dim regKey As Microsoft.Win32.RegistryKey
        Dim s As String

        regKey = Microsoft.Win32.Registry.CurrentUser
        regKey = regKey.OpenSubKey("Software\GarteBex", True)

        If regKey Is Nothing Then
            regKey = Microsoft.Win32.Registry.LocalMachine
            regKey = regKey.OpenSubKey("Software\GarteBex", True)
            If regKey Is Nothing Then
                regKey = Microsoft.Win32.Registry.CurrentUser
                regKey = regKey.CreateSubKey("Software\GarteBex")
            End If
        End If

        s = regKey.GetValue("GUID", "")
        If s = "" Then
            s = System.Guid.NewGuid.ToString()
            regKey.SetValue("GUID", s)
        End If
        Return s
    End Function
#End Region

#Region "Get all episodes of a show for a given season by APData"
    ''' <summary>
    ''' Returns positions in database, not index, of the real episodes whose show and season match
    ''' the season record.
    ''' </summary>
    Friend Function GetAllEpisodes(ByVal virtApd As APData) As Collection
        Dim currApd As APData
        Dim list As New Collection

        For i = 0 To database.Count - 1
            currApd = database(i)

            If Not currApd.VirtualTVShow AndAlso currApd.Kind = tvShow AndAlso currApd.TVShow = virtApd.TVShow AndAlso currApd.TVSeason = virtApd.TVSeason Then
                list.Add(i)
            End If
        Next

        Return list
    End Function
#End Region

#Region "Get all episodes of a show for a given season by IDXData"
    ''' <summary>
    ''' Same selection over index, skipping free entries. Each entry's record is loaded first so
    ''' that its show and season can be compared.
    ''' </summary>
    Friend Function GetAllEpisodes(ByVal virtidx As IDXData) As Collection
        Dim currIdx As IDXData
        Dim list As New Collection

        For i = 0 To index.Count - 1
            currIdx = index(i)
            CheckAPD(currIdx)
            If currIdx.status <> IDXStatus.free AndAlso Not currIdx.apd.VirtualTVShow AndAlso _
                currIdx.apd.Kind = tvShow AndAlso _
                    currIdx.apd.TVShow = virtidx.apd.TVShow AndAlso currIdx.apd.TVSeason = virtidx.apd.TVSeason Then
                list.Add(i)
            End If
        Next

        Return list
    End Function
#End Region

#Region "ITunesDel"
    ''' <summary>
    ''' Deletes the iTunes track found by the record's title. When the record's Kind disagrees with
    ''' the playlist the track was found in, the user must confirm first. Without a title nothing
    ''' happens.
    ''' </summary>
    Friend Sub ITunesDel(ByVal filename As String, ByVal mpd As APData)

        Dim iTrack As IITTrack
        Dim wasMovie As Boolean
        Dim name As String = Nothing

        If iTunesApp Is Nothing Then
            AttachToITunes()
        End If
        If mpd.Title Is Nothing Then Exit Sub

        iTrack = FindMovie(mpd, wasMovie, name)
        If Not iTrack Is Nothing Then
            If mpd.Kind = "Movie" AndAlso Not wasMovie Then
                If (MsgBox(name & " is currently listed as a TV Show, delete the TV Show?", MsgBoxStyle.YesNo) = MsgBoxResult.No) Then Exit Sub
            ElseIf mpd.Kind = tvShow AndAlso wasMovie Then
                If (MsgBox(name & " is currently listed as a movie, delete the movie?", MsgBoxStyle.YesNo) = MsgBoxResult.No) Then Exit Sub
            End If

            iTrack.Delete()
        End If

    End Sub
#End Region

#Region "ITunesMove"
    ''' <summary>
    ''' Replaces the iTunes track of a moved file. The old track is deleted, the new file is added,
    ''' and the new track is looked for up to three times, one second apart. It is then marked as
    ''' played once, now.
    ''' </summary>
    Friend Sub ITunesMove(ByVal fromFN As String, ByVal toFN As String, ByVal mpd As APData)

        Dim iTrack As IITTrack
        Dim wasMovie As Boolean
        Dim iStat As IITOperationStatus
        Dim name As String = Nothing
        Dim i As Integer

        If iTunesApp Is Nothing Then
            AttachToITunes()
        End If
        If mpd.Title Is Nothing Then Exit Sub

        iTrack = FindMovie(mpd, wasMovie, name)
        If Not iTrack Is Nothing Then
            If mpd.Kind = "Movie" AndAlso Not wasMovie Then
                If (MsgBox(name & " is currently listed as a TV Show, delete the TV Show?", MsgBoxStyle.YesNo) = MsgBoxResult.No) Then Exit Sub
            ElseIf mpd.Kind = tvShow AndAlso wasMovie Then
                If (MsgBox(name & " is currently listed as a movie, delete the movie?", MsgBoxStyle.YesNo) = MsgBoxResult.No) Then Exit Sub
            End If

            iTrack.Delete()

            ' now you need to add the new file back...
            iStat = iTunesLibPlaylist.AddFile(toFN)

            If iStat Is Nothing Then
                LogError("Could not add " & toFN & " to iTunes")
                Exit Sub
            End If

            ' you have to find it in order to fiddle with it
            i = 0
            While i < 3
                iTrack = FindMovie(mpd, wasMovie, toFN)
                If Not iTrack Is Nothing Then Exit While
                Threading.Thread.Sleep(1000)
                i = i + 1
            End While

            If i = 3 Then
                LogError("Could not set " & toFN & " to watched in iTunes.")
                Exit Sub
            End If

            iTrack.PlayedCount = 1
            iTrack.PlayedDate = Date.Now
            iTrack = iTunesLibPlaylist.AddTrack(iTrack)

        End If

    End Sub
#End Region

#Region "AttachToITunes"
    ''' <summary>
    ''' Attaches to iTunes and caches the library playlist and the Movies and TV Shows track
    ''' collections. The detector is optional, and it is only consulted when it can be created.
    ''' Returns True and sets iTunesAttached only once a source named "Library" is found.
    ''' </summary>
    Friend Function AttachToITunes() As Boolean
        Dim ITD As ITDETECTORLib.iTunesDetector = Nothing
        Dim iTunesSources As IITSourceCollection

        Try
            ITD = New ITDETECTORLib.iTunesDetector
        Catch ex As Exception

        End Try

        If Not ITD Is Nothing Then
            If ITD.IsiTunesAvailable = False Then
                LogError("iTunes not installed, closing")
                Return False
            End If
        End If

        Try
            iTunesApp = New iTunesLib.iTunesApp
        Catch ex As Exception
            LogError("Problem with attaching to iTunes: " & ex.Message)
            AttachToITunes = False
            Exit Function
        End Try

        If iTunesApp Is Nothing Then
            LogError("Problem with attaching to iTunes.")
            Return False
        End If

        iTunesLibPlaylist = iTunesApp.LibraryPlaylist
        If iTunesLibPlaylist Is Nothing Then
            LogError("Problem with attaching to iTunes.")
            Return False
        End If


        Try
            iTunesSources = iTunesApp.Sources
            For Each iSrc As IITSource In iTunesSources
                If iSrc.Name = "Library" Then
                    iTunesSrc = iSrc
                    movieTracks = iSrc.Playlists.ItemByName("Movies").Tracks
                    tvTracks = iSrc.Playlists.ItemByName("TV Shows").Tracks
                    iTunesAttached = True
                    Return True

                End If
            Next
        Catch ex As Exception
            LogError("Couldn't connect to iTunes.")
        End Try

        Return False

    End Function
#End Region

#Region "find movie"
    ''' <summary>
    ''' Movies are searched before TV Shows, so a title present in both resolves to the movie. movie
    ''' and fileName are set only when a track is found.
    ''' </summary>
    Friend Function FindMovie(ByVal mpd As APData, ByRef movie As Boolean, ByRef fileName As String) As IITTrack
        Dim track As IITTrack

        If mpd.Title <> "" Then
            track = movieTracks.ItemByName(mpd.Title)
            If Not track Is Nothing Then
                movie = True
                fileName = mpd.Title
                Return track
            End If

            track = tvTracks.ItemByName(mpd.Title)
            If Not track Is Nothing Then
                movie = False
                fileName = mpd.Title
                Return track
            End If
        End If

        Return Nothing

    End Function
#End Region

#Region "GetCompositeFlag"
    ''' <summary>
    ''' A season record gets a flag bit only when every one of its episodes has it. For example,
    ''' episodes with flags 9 and 1 give 1. A season with no episodes gets 0. Works on the database
    ''' list that ReadDB builds.
    ''' </summary>
    Friend Sub GetCompositeFlag(ByRef virtApd As APData)
        Dim episodeArray As New Collection
        Dim currIndex As Integer
        Dim currApd As APData
        Dim allSet As Boolean

        'only handles virt tv shows at the APData level
        virtApd.flags = 0
        episodeArray = GetAllEpisodes(virtApd)
        If Not episodeArray.Count = 0 Then
            For i = 0 To 7
                allSet = True
                For Each currIndex In episodeArray
                    currApd = database(currIndex)
                    If (currApd.flags And (1 << i)) = 0 Then
                        allSet = False
                        Exit For
                    End If
                Next
                If allSet Then virtApd.flags = virtApd.flags Or (1 << i)
            Next
        End If


    End Sub
#End Region

#Region "GetCompositeFlag"
    ''' <summary>
    ''' Tri-state answer for bit i over the selected rows, or all rows with useAll: 1 when all have
    ''' it, 0 when none do, -1 when mixed or when there are no rows. Each row is loaded through
    ''' LVItoIDX, which reads its full record.
    ''' </summary>
    Friend Function GetCompositeFlag(ByVal lv As ListView, ByVal i As Integer, Optional ByVal useAll As Boolean = False) As Integer
        Dim anstate As Integer = -1

        If useAll Then

            For Each lvi As ListViewItem In lv.Items
                Dim lvidx As IDXData = LVItoIDX(lvi.Tag)

                If lvidx.flags And (1 << i) Then
                    If anstate = -1 Then
                        anstate = 1
                    ElseIf anstate = 1 Then

                    Else
                        Return -1
                    End If
                Else
                    If anstate = -1 Then
                        anstate = 0
                    ElseIf anstate = 1 Then
                        Return -1
                    End If
                End If
            Next
        Else


            For Each lvi As ListViewItem In lv.SelectedItems
                Dim lvidx As IDXData = LVItoIDX(lvi.Tag)

                If lvidx.flags And (1 << i) Then
                    If anstate = -1 Then
                        anstate = 1
                    ElseIf anstate = 1 Then

                    Else
                        Return -1
                    End If
                Else
                    If anstate = -1 Then
                        anstate = 0
                    ElseIf anstate = 1 Then
                        Return -1
                    End If
                End If
            Next
        End If
        Return anstate


    End Function
#End Region

#Region "SetCompositeFlag"

    ''' <summary>
    ''' Sets (val = 1) or clears bit i on each selected row. A season row also applies the change to
    ''' every episode of that season in index. Each changed entry is marked dirty and stored back,
    ''' and the row's tag and image are updated and repainted.
    ''' </summary>
    Friend Sub SetCompositeFlag(ByVal lv As ListView, ByVal i As Integer, ByVal val As Integer)
        Dim idx As IDXData
        Dim selIDX As IDXData
        Dim entry As Integer

        IDXDirty = True
        For Each lvi As ListViewItem In lv.SelectedItems
            selIDX = LVItoIDX(lvi.Tag)
            If selIDX.key.Substring(0, 1) = "2" Then
                For entry = 0 To index.Count - 1

                    idx = index(entry)
                    If IsSeasonEpisode(selIDX, idx) Then
                        If val = 1 Then
                            idx.flags = idx.flags Or (1 << i)
                        Else
                            idx.flags = idx.flags And Not (1 << i)
                        End If
                        idx.status = IDXStatus.dirty
                        AddIndex(idx, True)
                    End If
                Next
            End If

            ' only reset flag for the selected item...or should be reset for other selected items too?
            If val = 1 Then
                selIDX.flags = selIDX.flags Or (1 << i)
                selIDX.apd.flags = selIDX.flags
            Else
                selIDX.flags = selIDX.flags And Not (1 << i)
                selIDX.apd.flags = selIDX.flags
            End If
            selIDX.status = IDXStatus.dirty
            lvi.Tag = selIDX
            AddIndex(selIDX, True)
            lvi.ImageIndex = GetImageIndex(selIDX.flags)

            lv.Invalidate(lvi.Bounds)

        Next
        lv.Update()

    End Sub

#End Region

#Region "ClearCompositeFlag"
    ''' <summary>
    ''' Clears the four fixed flag bits 0 to 3 on the selected rows. The user-defined bits 4 to 7
    ''' are kept.
    ''' </summary>
    Friend Sub ClearCompositeFlag(ByVal lv As ListView)

        For i = 0 To 3
            SetCompositeFlag(lv, i, 0)
        Next
    End Sub
#End Region

#Region "CheckFlags"
    ''' <summary>
    ''' ckValues holds one entry per bit: 1 means the bit must be set, 0 means it must be clear, and
    ''' any other value is ignored. For example, with {1, 0, -1, ...} flags 1 pass and flags 3 fail.
    ''' </summary>
    Friend Function CheckFlags(ByVal flag As Byte, ByVal ckValues() As Integer) As Boolean
        Dim i As Integer

        ' check filters for flags
        CheckFlags = True
        For i = 0 To 7
            If ckValues(i) = 1 Then
                If (flag And (1 << i)) = 0 Then
                    Return False
                End If
            ElseIf ckValues(i) = 0 Then
                If flag And (1 << i) Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function
#End Region

#Region "FilterByTitle"
    ''' <summary>
    ''' Only the title is lowercased before IndexOf, so filterTitle has to be lowercase already to
    ''' match. Archived items (bit 128) fail while hideArchived is on.
    ''' </summary>
    Friend Function FilterByTitle(ByVal idx As IDXData) As Boolean
        Dim titleLC As String

        CheckAPD(idx)

        If idx.apd.Title = Nothing Then Return False
        titleLC = idx.apd.Title.ToLower
        If titleLC.IndexOf(filterTitle) <> -1 Then
            If Not (hideArchived AndAlso (idx.flags And 128)) Then
                Return True

            End If
        End If
        Return False

    End Function

#End Region

#Region "FilterByActor"
    Friend Function FilterByActor(ByVal idx As IDXData) As Boolean
        Dim actorLC As String

        CheckAPD(idx)
        If idx.apd.Actors = Nothing Then Return False
        actorLC = idx.apd.Actors.ToLower
        If actorLC.IndexOf(filterActor) <> -1 Then
            If Not (hideArchived AndAlso (idx.flags And 128)) Then
                Return True
            End If
        End If
        Return False
    End Function
#End Region

#Region "FilterByDirector"
    Friend Function FilterByDirector(ByVal idx As IDXData) As Boolean

        Dim directorLC As String

        CheckAPD(idx)

        If idx.apd.Director = Nothing Then Return False
        directorLC = idx.apd.Director.ToLower
        If directorLC.IndexOf(filterDirector) <> -1 Then
            If Not (hideArchived AndAlso (idx.flags And 128)) Then
                Return True
            End If
        End If
        Return False
    End Function
#End Region

#Region "FilterByYear"
    ''' <summary>
    ''' The date must start with four digits. For example, "1985-07-03" passes for a range of 1980
    ''' to 1989.
    ''' </summary>
    Friend Function FilterByYear(ByVal idx As IDXData) As Boolean
        Dim year As Integer

        CheckAPD(idx)
        If idx.apd.MovieDate Is Nothing OrElse idx.apd.MovieDate.Length < 4 Then Return False
        Dim s = idx.apd.MovieDate.Substring(0, 4)

        If Not IsNumeric(s) Then Return False
        year = CInt(s)

        If year >= filterYearStart AndAlso year <= filterYearEnd Then
            If Not (hideArchived AndAlso (idx.flags And 128)) Then
                Return True
            End If
        End If
        Return False
    End Function
#End Region

#Region "FilterByFlag"
    ''' <summary>
    ''' For example, filterFlag 4 accepts flags 12, because bit 2 is set. -2 excludes archived items
    ''' whatever hideArchived says.
    ''' </summary>
    Friend Function FilterByFlag(ByVal idx As IDXData) As Boolean

        If filterFlag = -1 Then
            If (idx.flags And 1) = 0 AndAlso (idx.flags And 2) = 0 Then
                If Not (hideArchived AndAlso (idx.flags And 128)) Then
                    Return True
                End If
            End If
            Return False
        ElseIf filterFlag = -2 Then
            If (idx.flags And 128) = 128 Then Return False
            Return True
        End If

        If (idx.flags And filterFlag) > 0 Then
            If Not (hideArchived AndAlso (idx.flags And 128)) Then
                Return True
            End If
        End If

        If filterFlag = 0 AndAlso idx.flags = 0 Then
            If Not (hideArchived AndAlso (idx.flags And 128)) Then
                Return True
            End If

        End If
        Return False
    End Function
#End Region

#Region "FilterByGenre"

    ''' <summary>
    ''' Every filter genre must appear among the item's comma-separated genres, trimmed. The GoTo
    ''' moves on to the next filter genre once one is found. For example, "Drama, Comedy" passes
    ''' {"Comedy"} and fails {"Comedy", "Horror"}. Matching ignores case because of Option Compare
    ''' Text.
    ''' </summary>
    Friend Function FilterByGenre(ByVal idx As IDXData) As Boolean

        CheckAPD(idx)
        If idx.apd.Genre Is Nothing OrElse (hideArchived AndAlso (idx.flags And 128)) Then Return False
        Dim deconGenres() As String = idx.apd.Genre.Split(",")
        For Each k In filterGenres
            For Each d In deconGenres
                If k = d.Trim() Then
                    GoTo innerLoopExit
                End If
            Next
            Return False
innerLoopExit:
        Next

        Return True
    End Function
#End Region

#Region "filter by Kind"
    Friend Function FilterByKind(ByVal idx As IDXData) As Boolean
        CheckAPD(idx)
        If Not idx.apd.Kind Is Nothing AndAlso idx.apd.Kind = filterKind Then
            If Not (hideArchived AndAlso (idx.flags And 128)) Then
                Return True
            End If
        End If
        Return False
    End Function
#End Region

#Region "Get and set registry settings"
    ''' <summary>
    ''' Opens the program's key for keyname under the current user for writing, creating it when
    ''' missing, so the getters and setters below always have a key.
    ''' </summary>
    Friend Function CheckRegRoot(ByVal keyname As String) As Microsoft.Win32.RegistryKey
        Dim regKey As Microsoft.Win32.RegistryKey

        regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\GarteBex\Movie Library\" & keyname, True)
        If regKey Is Nothing Then
            regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\GarteBex\Movie Library\" & keyname)
        End If
        Return regKey
    End Function

    ''' <summary>
    ''' A missing value gives "".
    ''' </summary>
    Friend Function GetSetting(ByVal keyname As String, ByVal valuename As String) As String
        Dim reg As Microsoft.Win32.RegistryKey
        Dim value As String

        reg = CheckRegRoot(keyname)

        value = reg.GetValue(valuename, "")
        Return value
    End Function

    ''' <summary>
    ''' Returns name and value pairs as rows of a two-column array, or Nothing when the key has no
    ''' values.
    ''' </summary>
    Friend Function GetAllSettings(ByVal keyname As String) As String(,)
        Dim i As Integer
        Dim value As String
        Dim reg As Microsoft.Win32.RegistryKey
        Dim ar() As String
        Dim sas(,) As String

        reg = CheckRegRoot(keyname)
        ar = reg.GetValueNames()
        If ar.Length > 0 Then
            ReDim sas(ar.Length - 1, 1)

            For Each value In ar
                sas(i, 0) = value
                sas(i, 1) = reg.GetValue(value)
                i = i + 1
            Next
            Return sas
        End If
        Return Nothing

    End Function

    Friend Sub SaveSetting(ByVal keyname As String, ByVal valuename As String, ByVal value As String)
        Dim reg As Microsoft.Win32.RegistryKey

        reg = CheckRegRoot(keyname)
        reg.SetValue(valuename, value)
    End Sub

    Friend Sub DeleteSetting(ByVal keyname As String, ByVal valuename As String)
        Dim reg As Microsoft.Win32.RegistryKey
        reg = CheckRegRoot(keyname)
        If reg.GetValue(valuename) IsNot Nothing Then
            reg.DeleteValue(valuename)
        End If
    End Sub
#End Region

#Region "Structures"
    ''' <summary>
    ''' These numbers are what key field 4 stores.
    ''' </summary>
    Friend Enum IDXStatus
        active = 0
        free = 1
        dirty = 2
    End Enum

    Friend Enum listingType
        singleLine = 0
        summary = 1
        detailed = 2
    End Enum

    ''' <summary>
    ''' Signature shared by the FilterBy functions.
    ''' </summary>
    Friend Delegate Function FilterFnc(ByVal idx As IDXData) As Boolean
#End Region

    Friend Enum FieldNumber As Byte
        EndOfFile = 0
        Title = 1
        Kind = 2
        Director = 3
        Producer = 4
        Screenwriter = 5
        Actors = 6
        Cast = 7
        MovieDate = 8
        Rating = 9
        Genre = 10
        TVShow = 11
        TVSeason = 12
        TVEpisodeID = 13
        TVEpisode = 14
        TVNetwork = 15
        ShortDescription = 16
        LongDescription = 17
        ASIN = 18
        Cover = 19
        FeedURL = 20
        EpisodeURL = 21
        Category = 22
        Keyword = 23
        Advisory = 24
        Podcast = 25
        Copyright = 26
        Tracks = 27
        Disks = 28
        Grouping = 29
        EncodingTool = 30
        Comment = 31
        Gapless = 32
        Compilation = 33
        SortName = 34
        SortArtist = 35
        SortAlbumArtist = 36
        SortAlbum = 37
        SortShow = 38
        Chapters = 39
        Toggles = 40
        ToggleState = 41
        Flags = 42
        Filename = 43
        Duration = 44
        HD = 45
        CNID = 46
        offset = 47
        Max = 48

    End Enum

    Friend Enum tagTypeEnum
        ttComplete = 0
        ttOpen = 1
        ttClose = 2
        ttText = 3
        ttUnknown = 4
    End Enum

    ''' <summary>
    ''' Pairs the rating text found in a file with the text shown for it. ToString gives the display
    ''' text, so the structure can be shown as it is.
    ''' </summary>
    Friend Structure knownRatingsData
        Friend atomString As String
        Friend displayString As String

        Public Sub New(ByVal ast As String, ByVal ds As String)
            atomString = ast
            displayString = ds
        End Sub

        Public Overrides Function ToString() As String
            Return displayString
        End Function

    End Structure

    ''' <summary>
    ''' One index entry, and a value type: every assignment copies it, while apd still refers to the
    ''' same record object. apdOffset and apdLength describe the record's slot in the database file,
    ''' and the slot can be longer than the record after a free slot is reused. flags mirrors key
    ''' field 3 and status mirrors field 4. apd stays Nothing until CheckAPD loads it.
    ''' </summary>
    Friend Structure IDXData
        Friend idxSub As Integer
        Friend key As String
        Friend apd As APData
        Friend apdOffset As Long
        Friend apdLength As Integer
        Friend displayName As String
        Friend flags As Byte
        Friend status As IDXStatus

        Public Sub New(ByVal k As String)
            key = k
        End Sub

        Public Overrides Function ToString() As String
            Return displayName
        End Function

    End Structure

    Friend Structure chapterData
        Implements IComparable
        Friend number As Integer
        Friend title As String
        Friend duration As TimeSpan

        ''' <summary>
        ''' Orders chapters by number alone, and equal numbers compare as 0.
        ''' </summary>
        Public Function CompareTo(ByVal x As Object) As Integer Implements System.IComparable.CompareTo
            Dim cd As chapterData = x

            If Me.number > cd.number Then
                Return 1
            End If

            If Me.number < cd.number Then
                Return -1
            End If

            Return 0
        End Function
    End Structure

    ''' <summary>
    ''' One network share: remoteName is the share name and localName its path on the sharing
    ''' machine.
    ''' </summary>
    Friend Structure shareData
        Friend remoteName As String
        Friend localName As String
    End Structure

End Module
