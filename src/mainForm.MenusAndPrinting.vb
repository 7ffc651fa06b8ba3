' Handles the main form's menu commands, prints the movie list page by page, and sets the labels
' on the list's right-click menu. The preferences handler copies each dialog control into a shared
' setting and saves it, then rebuilds index display names and the list view when the year or
' episode options change. Printing is driven by pd_PrintPage. PrintMovies keeps its position in
' the shared printItemCount, which survives between pages. It hands each list item to one of three
' layout functions, which move yPos down and return False when the page is full. Built-in flags
' use slots 0 to 3 of flagLabels and flagKeys, and user-defined flags use slots 4 to 7.
Option Compare Text
Option Explicit On
Imports System.io
Imports MovieLibrary.Global
Imports Microsoft.Win32
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Management
Imports System.Text
Imports iTunesLib

Partial Public Class mainForm
	Inherits System.Windows.Forms.Form

#Region "Form Variables"
	'Variables for implementing printing

#End Region

#Region "Main Form Button Clicks"
	''' <summary>
	''' Nothing changes unless the dialog closes with a result other than Cancel. The old
	''' allSeasonEpisodes and displayYear values are kept so that the costly index and list rebuilds
	''' at the end run only when one of them has changed.
	''' </summary>
	Private Sub mnuPreferences_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPreferences.Click
		Dim prefWindow As New Preferences   'Defines and opens a new preferences window as prefWindow
		Dim origAllSeasonEpisodes As Boolean = allSeasonEpisodes   'Save original value of allSeasonEpisodes
		Dim origDisplayYear As Boolean = displayYear
		Dim i As Integer
		Dim entry As IDXData

		If prefWindow.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
			stripParens = prefWindow.cbStripParens.Checked()
			SaveSetting(sectionName, "StripParens", CStr(stripParens))
			' Turning sorting on sorts the list at once, but only on the change from off to on.
			' Turning it off just clears sortList and leaves the rows in their current order.
			If prefWindow.cbSort.Checked Then
				If Not sortList Then
					sortList = True
					lvMovies.Sorting = Windows.Forms.SortOrder.Ascending
					lvMovies.Sort()
				End If
			Else
				sortList = False
			End If
			SaveSetting(sectionName, "SortList", CStr(sortList))
			allSeasonEpisodes = prefWindow.cbAllEpisodes.Checked()
			SaveSetting(sectionName, "AllEpisodes", CStr(allSeasonEpisodes))
			If prefWindow.cbCheckForUpdates.Checked Then
				checkForUpdates = True
				' An empty days box falls back to 7. The day count is saved only while checking is
				' enabled, so the previously saved count stays when checking is turned off.
				If prefWindow.tbCheckDays.Text = "" Then checkForUpdateDays = 7 Else checkForUpdateDays = CInt(prefWindow.tbCheckDays.Text)
				SaveSetting(sectionName, "CheckForUpdateDays", CStr(checkForUpdateDays))
			Else
				checkForUpdates = False
			End If
			SaveSetting(sectionName, "CheckForUpdates", CStr(checkForUpdates))
			displayYear = prefWindow.cbDisplayYear.Checked()
			SaveSetting(sectionName, "DisplayYear", CStr(displayYear))
			answerYesOnErrors = prefWindow.cbAnswerYes.Checked()
			SaveSetting(sectionName, "AnswerYes", CStr(answerYesOnErrors))
			updateiTunes = prefWindow.cbUpdateiTunes.Checked()
			SaveSetting(sectionName, "UpdateiTunes", CStr(updateiTunes))
			autoITunes = prefWindow.cbautoITunes.Checked()
			SaveSetting(sectionName, "AutoITunes", CStr(autoITunes))
			MLDroid = prefWindow.cbMLDroid.Checked()
			' When MLDroid is switched on with no file name yet, the user is asked for one. If
			' that fails, the option is logged as disabled and saved as False. An existing name is
			' kept without asking again.
			If MLDroid Then
				If MLDroidFileName = "" Then
					If Not SetMLDroidFilename() Then
						LogError("MLDroid option disabled.")
						MLDroid = False
					Else
						SaveSetting(sectionName, "MLDroidFilename", MLDroidFileName)
					End If
				End If
			End If
			SaveSetting(sectionName, "MLDroid", CStr(MLDroid))

			' Each of the four user flag rows fills one slot, 4 to 7, and shows or hides its
			' context-menu item. The key is stored as the character code of the first letter in
			' upper case, so "w" becomes 87. If the key box is empty, the previous key in that
			' slot and in the saved settings is left as it was. An empty label clears the slot and
			' deletes both saved values.
			If prefWindow.tbFlag1.Text <> "" Then
				flagLabels(4) = prefWindow.tbFlag1.Text
				If prefWindow.tbKey1.Text <> "" Then flagKeys(4) = AscW(prefWindow.tbKey1.Text.ToUpper.ToCharArray()(0))
				cmnuOpt1.Visible = True
				SaveSetting(sectionName, "Label1", prefWindow.tbFlag1.Text)
				If prefWindow.tbKey1.Text <> "" Then SaveSetting(sectionName, "Key1", prefWindow.tbKey1.Text)
			Else
				cmnuOpt1.Visible = False
				flagLabels(4) = Nothing
				flagKeys(4) = Nothing
				DeleteSetting(sectionName, "Label1")
				DeleteSetting(sectionName, "Key1")
			End If
			If prefWindow.tbFlag2.Text <> "" Then
				flagLabels(5) = prefWindow.tbFlag2.Text
				If prefWindow.tbKey2.Text <> "" Then flagKeys(5) = AscW(prefWindow.tbKey2.Text.ToUpper.ToCharArray()(0))
				cmnuOpt2.Visible = True
				SaveSetting(sectionName, "Label2", prefWindow.tbFlag2.Text)
				If prefWindow.tbKey2.Text <> "" Then SaveSetting(sectionName, "Key2", prefWindow.tbKey2.Text)
			Else
				cmnuOpt2.Visible = False
				flagLabels(5) = Nothing
				flagKeys(5) = Nothing
				DeleteSetting(sectionName, "Label2")
				DeleteSetting(sectionName, "Key2")
			End If
			If prefWindow.tbFlag3.Text <> "" Then
				flagLabels(6) = prefWindow.tbFlag3.Text
				If prefWindow.tbKey3.Text <> "" Then flagKeys(6) = AscW(prefWindow.tbKey3.Text.ToUpper.ToCharArray()(0))
				cmnuOpt3.Visible = True
				SaveSetting(sectionName, "Label3", prefWindow.tbFlag3.Text)
				If prefWindow.tbKey3.Text <> "" Then SaveSetting(sectionName, "Key3", prefWindow.tbKey3.Text)
			Else
				flagLabels(6) = Nothing
				flagKeys(6) = Nothing
				DeleteSetting(sectionName, "Label3")
				DeleteSetting(sectionName, "Key3")
				cmnuOpt3.Visible = False
			End If
			If prefWindow.tbFlag4.Text <> "" Then
				flagLabels(7) = prefWindow.tbFlag4.Text
				If prefWindow.tbKey4.Text <> "" Then flagKeys(7) = AscW(prefWindow.tbKey4.Text.ToUpper.ToCharArray()(0))
				cmnuOpt4.Visible = True
				SaveSetting(sectionName, "Label4", prefWindow.tbFlag4.Text)
				If prefWindow.tbKey4.Text <> "" Then SaveSetting(sectionName, "Key4", prefWindow.tbKey4.Text)
			Else
				flagLabels(7) = Nothing
				flagKeys(7) = Nothing
				DeleteSetting(sectionName, "Label4")
				DeleteSetting(sectionName, "Key4")
				cmnuOpt4.Visible = False
			End If

			' Every index entry's display name is rebuilt from its key and written back with
			' AddIndex. This happens before the list is refilled below, so the refilled rows carry
			' names in the new year format.
			If origDisplayYear <> displayYear Then	'If displayYear changed, update index entries
				For i = 0 To index.Count - 1
					entry = index(i)
					entry.displayName = CreateIDXDisplayName(entry.key)
					AddIndex(entry, True)	'Update the index
				Next
			End If

			'Refresh the list if displayYear or allSeasonEpisodes changed
			If origAllSeasonEpisodes <> allSeasonEpisodes OrElse origDisplayYear <> displayYear Then
				' decoding stays True only while the list is cleared and refilled, and it is
				' lowered again afterwards.
				decoding = True
				lvMovies.Items.Clear()	'Clear and fill the list
				FillLV()
				decoding = False
			End If

			' defaultFlag is not read from the dialog here. Its current value is saved on every
			' accepted dialog.
			SaveSetting(sectionName, "defaultFlag", CStr(defaultFlag))
			' The field numbers are joined into one comma list, so fields 1, 4 and 7 become
			' "1,4,7," and then "1,4,7" once the last character is dropped. An empty list is saved
			' as an empty string.
			If prefWindow.seExportFields IsNot Nothing Then	  'cancel out if exportFields were not defined by export prefs
				exportFields = prefWindow.seExportFields	'get new exportFields and save them
				Dim exportField As Integer
				Dim rtnString As New StringBuilder
				For Each exportField In exportFields
					rtnString.Append(CStr(exportField) & ",")
				Next
				If rtnString.Length > 1 Then rtnString.Remove(rtnString.Length - 1, 1)	 'remove trailing comma
				SaveSetting(sectionName, "ExportFields", rtnString.ToString)
			End If
			SaveSetting(sectionName, "ExportEpisodes", CStr(prefWindow.seExportEpisodes))
			exportEpisodes = prefWindow.seExportEpisodes

			' Both redirect paths are kept in upper case. An empty box deletes the saved value and
			' sets the variable to Nothing, and the movie player setting follows the same pattern.
			If prefWindow.tbDirRedirectFrom.Text <> "" Then
				dirRedirectFrom = prefWindow.tbDirRedirectFrom.Text.ToUpper
				SaveSetting(sectionName, "DirRedirectFrom", dirRedirectFrom)
			Else
				DeleteSetting(sectionName, "DirRedirectFrom")
				dirRedirectFrom = Nothing
			End If
			If prefWindow.tbMoviePlayer.Text <> "" Then
				moviePlayer = prefWindow.tbMoviePlayer.Text
				SaveSetting(sectionName, "MoviePlayer", moviePlayer)
			Else
				DeleteSetting(sectionName, "MoviePlayer")
				moviePlayer = Nothing
			End If
			If prefWindow.tbDirRedirectTo.Text <> "" Then
				dirRedirectTo = prefWindow.tbDirRedirectTo.Text.ToUpper
				SaveSetting(sectionName, "DirRedirectTo", dirRedirectTo)
			Else
				DeleteSetting(sectionName, "DirRedirectTo")
				dirRedirectTo = Nothing
			End If

			' SelectedIndex is -1 when nothing is chosen in the list, and that case is stored as
			' 0.
			overwrite = prefWindow.cbOverwrite.SelectedIndex
			If overwrite = -1 Then overwrite = 0
			SaveSetting(sectionName, "overwrite", CStr(overwrite))
		End If
	End Sub

	Private Sub mnuMLDroidFilename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMLDroidFilename.Click
		SetMLDroidFilename()
	End Sub

	''' <summary>
	''' Rewrites the MLDroid file from scratch using the index. A missing file name or a file that
	''' cannot be opened is logged and the refresh is skipped before any entry is read.
	''' </summary>
	Private Sub mnuMLDroidRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMLDroidRefresh.Click
		Dim entry As IDXData
		Dim i As Integer
		Dim maxItem As Integer
		Dim savedText As String = ""
		Dim sw As StreamWriter

		Try	 'Open the file to used as the MLDroid movies database
			If MLDroidFileName = "" Then
				LogError("Set MLDroid database name before refreshing")
				Return
			End If
			' With append set to False, an existing file is truncated rather than added to.
			sw = New StreamWriter(MLDroidFileName, False)   'overwrite any file that is there
		Catch ex As Exception
			LogError("Could not open " & MLDroidFileName & " (MLDroid Database).  update skipped.")
			Return
		End Try
		' The form's title is borrowed as a progress counter, for example "12 of 340". DoEvents
		' lets the window repaint during the loop. The Finally block puts the title back.
		Try
			savedText = Me.Text
			maxItem = index.Count
			For Each entry In index
				i += 1
				Me.Text = CStr(i) & " of " & CStr(maxItem)
				Application.DoEvents()
				' Only entries whose key begins with "0" and whose status is not free are written.
				' Each one has its details loaded through CheckAPD before its line is written.
				If entry.key.StartsWith("0") AndAlso entry.status <> IDXStatus.free Then
					CheckAPD(entry, True)   'is file transferred?
					WriteMLDroidLine(sw, entry)
					' The loop's copy of the apd is dropped after each line is written, so memory does
					' not grow with the size of the index; the index's own apd keeps its cover.
					entry.apd = Nothing
				End If
			Next
		Catch ex As Exception
			LogError("Failed refreshing MLDroid database.  Error = " & ex.Message & ex.StackTrace)
		Finally
			sw.Close()
			sw = Nothing
			LogStatus("MLDroid refresh complete.", EventLogEntryType.Information)
			Me.Text = savedText

		End Try
	End Sub

	''' <summary>
	''' The menu caption itself holds the current state. Under Option Compare Text the caption
	''' comparison ignores case.
	''' </summary>
	Private Sub mnuHideArchived_Click(sender As Object, e As EventArgs) Handles mnuHideArchived.Click
		If mnuHideArchived.Text = "Hide Archived!" Then
			mnuHideArchived.Text = "Show Archived!"
			hideArchived = True
			HideArchivedEntries()
		Else
			mnuHideArchived.Text = "Hide Archived!"
			hideArchived = False
			FillLV()
		End If
	End Sub

	Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
		SaveDatabase()	  'save everything
	End Sub

	''' <summary>
	''' The save happens on the form's close path, not in this handler.
	''' </summary>
	Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
		Me.Close()	'Save everything
	End Sub

	Private Sub mnuExitNoSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExitNoSave.Click
		' dontSave has to be set before Close so that the close path sees it and skips the save.
		dontSave = True	  'skip saving on exit
		Me.Close()
	End Sub

	Private Sub mnuUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUpdate.Click
		LookForUpdates(True)
	End Sub

	''' <summary>
	''' Walks every entry that is not free, loads its details and cleans the genre string. For
	''' example, "Drama,,Comedy," becomes "Drama,Comedy," and then "Drama,Comedy", and the entry is
	''' marked dirty. Every entry that is not free is written back with AddIndex, changed or not.
	''' </summary>
	Private Sub mnuFixDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFixDB.Click
		LogStatus("Starting fix DB.", EventLogEntryType.Information)
		Dim entryNum As Integer
		Dim temp As IDXData

		' IDXDirty is set before the loop, so the index is treated as changed even when no genre
		' needed fixing.
		IDXDirty = True	 'Mark index as dirty (so it gets rewritten, just in case).
		For entryNum = 0 To index.Count - 1
			temp = index(entryNum)
			If temp.status <> IDXStatus.free Then
				CheckAPD(temp, True)
				' A String compared with Nothing in Visual Basic counts as an empty string, so
				' this test also skips empty genres. That keeps the last-character Substring below
				' from seeing a zero length.
				If temp.apd.Genre <> Nothing Then
					If temp.apd.Genre.Contains(",,") Then 'remove extra comma 
						temp.apd.Genre = temp.apd.Genre.Replace(",,", ",")
						temp.status = IDXStatus.dirty
					End If
					If temp.apd.Genre.Substring(temp.apd.Genre.Length - 1, 1) = "," Then  'remove end comma 
						temp.apd.Genre = temp.apd.Genre.Substring(0, temp.apd.Genre.Length - 1)
						temp.status = IDXStatus.dirty
					End If
				End If
				AddIndex(temp, True)	'Update the index
			End If
		Next
		LogStatus("Fix DB complete.", EventLogEntryType.Information)
	End Sub

	Private Sub mnuHelp_Click(sender As Object, e As EventArgs) Handles mnuHelp.Click
		Help.ShowHelp(Me, "MovieLibrary.chm")	'Bring up the help
	End Sub

	Private Sub mnuForum_Click(sender As Object, e As EventArgs) Handles mnuForum.Click
		System.Diagnostics.Process.Start("http://www.movielibrary-home.example/forums/viewforum.php?f=4")
	End Sub

	Private Sub mnuWebSite_Click(sender As Object, e As EventArgs) Handles mnuWebSite.Click
		System.Diagnostics.Process.Start("http://www.movielibrary-home.example/MovieLibrary.htm")
	End Sub

	Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
		Dim myAboutBox As New AboutBox
		' The version label is built from the two version parts, giving "Version 2.5" for parts 2
		' and 5.
		myAboutBox.LabelVersion.Text = "Version " & MajVersion & "." & MinVersion
		myAboutBox.ShowDialog()
	End Sub

#End Region

#Region "Printing Functions"
	Private Sub pd_PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
		'Setup printing info
		PrintMovies(ev)

	End Sub

	''' <summary>
	''' Each page repeats the header, centred, and a separator, then lays out items from where the
	''' previous page stopped. printItemCount is only ever moved forward here, and is moved back
	''' only by printDetailed. It must be zero before the first page is printed.
	''' </summary>
	Private Sub PrintMovies(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
		Dim stringFormat As New System.Drawing.StringFormat
		Dim myHeaderFont As System.Drawing.Font = New System.Drawing.Font(printFont.FontFamily, printFont.Size + 4)	 'for big heading
		Dim lineHeight As Single = printFont.GetHeight(ev.Graphics)	 'get line height
		Dim YPos As Single = ev.PageBounds.Top + 2 * lineHeight
		Dim sizef As SizeF = ev.Graphics.MeasureString(headerText, myHeaderFont)	 'Get width of header text
		' Centring: with a page 850 units wide and a header 250 wide, the header starts at (850 -
		' 250) / 2 = 300.
		Dim startPos As Integer = CInt((ev.PageBounds.Right - ev.PageBounds.Left - sizef.Width) / 2)
		Dim temp As IDXData

		ev.Graphics.DrawString(headerText, myHeaderFont, Brushes.Black, startPos, YPos, stringFormat)	 'write the title
		YPos += lineHeight
		ev.Graphics.DrawString(sepString, printFont, Brushes.Black, ev.MarginBounds.Left, YPos, stringFormat)	   'draw separator line
		YPos += lineHeight
		While (printItemCount < lvMovies.Items.Count)	'give short, long, detailed listing
			temp = lvMovies.Items(printItemCount).Tag
			CheckAPD(temp, True)
			' The count is advanced before the layout call. A False return therefore means this
			' item has already been drawn, and the next page starts with the next item. The
			' exception is printDetailed, which moves the count back when it cannot fit a cover.
			printItemCount += 1
			Select Case printListingType
				Case listingType.singleLine
					' A full page asks for another page only if items remain. When the last item
					' fills the page, the loop ends normally and HasMorePages is set to False.
					If Not printSingle(temp.apd, ev, YPos, lineHeight) AndAlso printItemCount <> lvMovies.Items.Count Then
						ev.HasMorePages = True 'Needs page break
						Return
					End If
				Case listingType.summary
					If Not printSummary(temp.apd, ev, YPos, lineHeight) AndAlso printItemCount <> lvMovies.Items.Count Then
						ev.HasMorePages = True 'Needs page break
						Return
					End If
				Case listingType.detailed
					If Not printDetailed(temp.apd, ev, YPos, lineHeight) AndAlso printItemCount <> lvMovies.Items.Count Then
						ev.HasMorePages = True 'Needs page break
						Return
					End If
			End Select
		End While
		ev.HasMorePages = False   'End of print selection
	End Sub

	''' <summary>
	''' Despite its name, returns the height in page units that the text takes when wrapped to the
	''' given width, not a count of lines.
	''' </summary>
	Private Function numLines(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByRef input As String, ByVal width As Single) As Single
		numLines = ev.Graphics.MeasureString(input, printFont, CInt(width)).Height
	End Function

	''' <summary>
	''' TV episodes are skipped by returning True, which uses no space, unless all-season episodes
	''' are on or the show is virtual. The line reads Title [h:mm] (year) actors and is cut to one
	''' line with an ellipsis.
	''' </summary>
	Private Function printSingle(ByVal apd As APData, ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByRef yPos As Single, ByVal lineHeight As Single) As Boolean
		Dim stringFormat As New System.Drawing.StringFormat
		Dim temp2 As String

		If allSeasonEpisodes = False AndAlso apd.Kind = tvShow AndAlso apd.VirtualTVShow = False Then Return True	'don't print all season episodes
		Dim lineString As String = FixSpecialCharacters(apd.Title)
		If apd.duration.TotalSeconds <> 0 Then	'display duration
			' A TimeSpan prints as "01:45:30". Trimming the leading zeros gives "1:45:30", and
			' dropping the last three characters leaves "1:45". "00:45:10" trims to ":45:10", gets
			' its leading "0" back, and ends as "0:45".
			Dim timeString As String = apd.duration.ToString
			Dim trimmedString As String = timeString.TrimStart("0"c)
			If trimmedString.Substring(0, 1) = ":" Then trimmedString = "0" & trimmedString	'add leading zero back on (if needed)
			If trimmedString.Length > 3 Then trimmedString = trimmedString.Substring(0, trimmedString.Length - 3)
			lineString &= " [" & trimmedString & "]"
		End If
		temp2 = apd.MovieDate
		' Only a date whose first four characters are numeric adds a year, so "1999-05-01" adds
		' "(1999)".
		If temp2 IsNot Nothing AndAlso temp2.Length > 3 AndAlso IsNumeric(temp2.Substring(0, 4)) Then	 'get 4 digit year
			lineString &= " (" & temp2.Substring(0, 4) & ")"
		End If
		lineString &= " " & apd.Actors
		stringFormat.Trimming = StringTrimming.EllipsisWord
		Dim r As New RectangleF(ev.MarginBounds.Left, yPos, ev.MarginBounds.Right - ev.MarginBounds.Left, lineHeight)
		ev.Graphics.DrawString(lineString, printFont, Brushes.Black, r, stringFormat)
		yPos += lineHeight
		' The line is drawn before this check, so the line that crosses the bottom margin is still
		' printed on this page.
		If yPos > ev.MarginBounds.Bottom Then Return False Else Return True	 'yPos has not gone beyond the bottom margin
	End Function

	''' <summary>
	''' Prints the same title line as printSingle, then an indented description under it. The
	''' description is limited to maxDescLines lines.
	''' </summary>
	Private Function printSummary(ByVal apd As APData, ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByRef yPos As Single, ByVal lineHeight As Single) As Boolean
		Dim stringFormat As New System.Drawing.StringFormat
		Dim temp2 As String

		If allSeasonEpisodes = False AndAlso apd.Kind = tvShow AndAlso apd.VirtualTVShow = False Then Return True 'don't print all season episodes
		Dim lineString As String = FixSpecialCharacters(apd.Title) 'This is the first line of the display
		If apd.duration.TotalSeconds <> 0 Then	'display duration
			Dim timeString As String = apd.duration.ToString
			Dim trimmedString As String = timeString.TrimStart("0"c)
			If trimmedString.Substring(0, 1) = ":" Then trimmedString = "0" & trimmedString	'add leading zero back on (if needed)
			If trimmedString.Length > 3 Then trimmedString = trimmedString.Substring(0, trimmedString.Length - 3)
			lineString &= " [" & trimmedString & "]"
		End If
		temp2 = apd.MovieDate
		If temp2 IsNot Nothing AndAlso temp2.Length > 3 AndAlso IsNumeric(temp2.Substring(0, 4)) Then	 'get 4 digit year
			lineString &= " (" & temp2.Substring(0, 4) & ")"
		End If
		lineString &= " " & apd.Actors
		stringFormat.Trimming = StringTrimming.EllipsisWord
		Dim r As RectangleF = New RectangleF(ev.MarginBounds.Left, yPos, ev.MarginBounds.Right - ev.MarginBounds.Left, lineHeight)
		ev.Graphics.DrawString(lineString, printFont, Brushes.Black, r, stringFormat)
		yPos += lineHeight
		Dim yStart As Single = r.Bottom
		Dim descString As String	  'This will be the description
		' The long or short description is tried first according to the preference, then the other
		' one, then the text "No description".
		If useLongDescription Then	'take preference into account
			If apd.LongDescription IsNot Nothing Then
				descString = FixSpecialCharacters(apd.LongDescription)
			ElseIf apd.ShortDescription IsNot Nothing Then
				descString = FixSpecialCharacters(apd.ShortDescription)
			Else
				descString = "No description"
			End If
		Else
			If apd.ShortDescription IsNot Nothing Then
				descString = FixSpecialCharacters(apd.ShortDescription)
			ElseIf apd.LongDescription IsNot Nothing Then
				descString = FixSpecialCharacters(apd.LongDescription)
			Else
				descString = "No description"
			End If
		End If
		' The description is indented by 2% of the margin width and fills the remaining 98%. A
		' 650-unit width gives an indent of 13 and a box 637 wide.
		Dim startIndent As Single = CSng((ev.MarginBounds.Right - ev.MarginBounds.Left) * 2 / 100)
		Dim textBoxWidth As Single = CSng((ev.MarginBounds.Right - ev.MarginBounds.Left) * 98 / 100)
		Dim numberOfLines As Single
		Dim lines As Integer
		numberOfLines = numLines(ev, descString, textBoxWidth)	  'get the height of the description space
		' If the text measures 120 units high with 15-unit lines, that is 8 lines. With
		' maxDescLines at 5, the box is cut to 75 units and the drawn text is trimmed to fit.
		lines = CInt(numberOfLines / lineHeight)
		If lines > maxDescLines Then numberOfLines = maxDescLines * lineHeight	'limit number of lines
		r = New RectangleF(ev.MarginBounds.Left + startIndent, yPos, textBoxWidth, numberOfLines)
		ev.Graphics.DrawString(descString, printFont, Brushes.Black, r, stringFormat)
		' yPos becomes the lower of the description bottom and the title bottom. If that reaches
		' the bottom margin, the entry ends without its separator and the page is reported full.
		yPos = System.Math.Max(r.Bottom, yStart)
		If yPos >= ev.MarginBounds.Bottom Then Return False	'no more room to fit separator line and next line
		' The separator is drawn one line above the computed bottom, and yPos then returns to that
		' bottom for the next entry.
		yPos -= lineHeight
		ev.Graphics.DrawString(sepString, printFont, Brushes.Black, ev.MarginBounds.Left, yPos, stringFormat)	   'draw separator line
		yPos += lineHeight
		Return True   'success
	End Function

	''' <summary>
	''' Lays out the optional cover on the left, with text to its right. The text is the title and
	''' year, a separator in the title's rectangle, duration and actors, then the description. The
	''' entry's height is the taller of the cover and the text, plus 1.5 lines of spacing.
	''' </summary>
	Private Function printDetailed(ByVal apd As APData, ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByRef yPos As Single, ByVal lineHeight As Single) As Boolean
		Dim stringFormat As New System.Drawing.StringFormat
		Dim temp2 As String

		If allSeasonEpisodes = False AndAlso apd.Kind = tvShow AndAlso apd.VirtualTVShow = False Then Return True 'don't print all season episodes
		Dim textBoxWidth As Single
		Dim imageHeight As Single
		Dim imageWidth As Single
		Dim startIndent As Single
		Dim rectBottom As Single
		Dim r As RectangleF
		Dim yStart As Single
		Dim numberOfLines As Single
		Dim descString As String
		Dim lineString As String
		Dim imageScale As Single
		Dim lineWidth As SizeF
		If apd.Cover IsNot Nothing Then	 'scale image size to fit and lay out title
			' The cover is first scaled to (margin height - one line) / 2.2 tall. Its width is
			' then limited to a third of the margin height. With a 900-unit margin and 20-unit
			' lines, a 300x450 cover prints at about 267x400. A 600x450 cover would be 533 wide,
			' so it is cut to 300 wide and 225 tall.
			imageHeight = CSng(((ev.MarginBounds.Height - lineHeight) / 2.2))
			imageScale = apd.Cover.Height / imageHeight
			imageWidth = apd.Cover.Width / imageScale
			If imageWidth > (ev.MarginBounds.Bottom - ev.MarginBounds.Top) / 3 Then	'if width too wide, adjust to a shallower image
				imageWidth = CSng((ev.MarginBounds.Bottom - ev.MarginBounds.Top) / 3)
				imageScale = apd.Cover.Width / imageWidth
				imageHeight = apd.Cover.Height / imageScale
			End If
			' When the cover does not fit below yPos, the count is moved back one before returning
			' False. PrintMovies then starts a new page and tries this same item again.
			If yPos + imageHeight > ev.MarginBounds.Bottom Then printItemCount -= 1 : Return False	 'no room on page for image.  Start on new page
			r = New RectangleF(ev.MarginBounds.Left, yPos, imageWidth, imageHeight)
			ev.Graphics.DrawImage(apd.Cover, r)
			rectBottom = r.Bottom
		Else
			r = New RectangleF(ev.MarginBounds.Left, yPos, 0, 0)	'no cover: text starts at the left margin
			rectBottom = yPos
		End If
		' Text starts two font sizes to the right of the cover's right edge, or of the left margin
		' when there is no cover, because that rectangle has zero width.
		startIndent = r.Right + 2 * printFont.Size	'indent at least 2 more characters before starting text
		lineString = FixSpecialCharacters(apd.Title)	'title
		lineWidth = ev.Graphics.MeasureString(lineString, printFont)
		temp2 = apd.MovieDate
		If temp2 IsNot Nothing AndAlso temp2.Length > 3 AndAlso IsNumeric(temp2.Substring(0, 4)) Then	 'add 4 digit year
			lineString &= " (" & temp2.Substring(0, 4) & ")"
		End If
		r = New RectangleF(startIndent, yPos, ev.MarginBounds.Right - startIndent, lineHeight)
		stringFormat.Trimming = StringTrimming.EllipsisWord
		ev.Graphics.DrawString(lineString, printFont, Brushes.Black, r, stringFormat)
		' The separator is drawn in the title's own rectangle. Its width is measured before the
		' year is added, and it is cut off at a character boundary so it never runs past that
		' width.
		r = New RectangleF(startIndent, yPos, lineWidth.Width, lineWidth.Height)
		stringFormat.Trimming = StringTrimming.Character
		ev.Graphics.DrawString(sepString, printFont, Brushes.Black, r, stringFormat)
		stringFormat.Trimming = StringTrimming.EllipsisWord

		yStart = r.Bottom
		If apd.duration.TotalSeconds <> 0 Then	'do the movie duration
			Dim timeString As String = apd.duration.ToString
			Dim trimmedString As String = timeString.TrimStart("0"c)
			If trimmedString.Substring(0, 1) = ":" Then trimmedString = "0" & trimmedString	 'add leading zero back on (if needed)
			If trimmedString.Length > 3 Then trimmedString = trimmedString.Substring(0, trimmedString.Length - 3)
			lineString = "[" & trimmedString & "] "
		Else
			lineString = ""
		End If
		lineString &= FixSpecialCharacters(apd.Actors)	'continue with movie actors
		r = New RectangleF(startIndent, yStart, ev.MarginBounds.Right - startIndent, lineHeight)
		stringFormat.Trimming = StringTrimming.EllipsisWord
		ev.Graphics.DrawString(lineString, printFont, Brushes.Black, r, stringFormat)
		yStart = r.Bottom
		If useLongDescription Then
			If apd.LongDescription IsNot Nothing Then
				descString = FixSpecialCharacters(apd.LongDescription)
			ElseIf apd.ShortDescription IsNot Nothing Then
				descString = FixSpecialCharacters(apd.ShortDescription)
			Else
				descString = "No description"
			End If
		Else
			If apd.ShortDescription IsNot Nothing Then
				descString = FixSpecialCharacters(apd.ShortDescription)
			ElseIf apd.LongDescription IsNot Nothing Then
				descString = FixSpecialCharacters(apd.LongDescription)
			Else
				descString = "No description"
			End If
		End If

		textBoxWidth = ev.MarginBounds.Right - startIndent	 'allow for width of cover image on cover itself
		numberOfLines = numLines(ev, descString, textBoxWidth)
		' Next to a cover, the description height is limited to the cover height less 2.5 lines,
		' which covers the title, the actors line and a half-line gap. A 400-unit cover with
		' 20-unit lines allows 350. Without a cover the height is not limited.
		If apd.Cover IsNot Nothing AndAlso numberOfLines > rectBottom - yPos - 2.5 * lineHeight Then numberOfLines = CSng(rectBottom - yPos - 2.5 * lineHeight)	'make sure room for separator
		r = New RectangleF(startIndent, yStart, ev.MarginBounds.Right - startIndent, numberOfLines)
		ev.Graphics.DrawString(descString, printFont, Brushes.Black, r, stringFormat)
		yPos = System.Math.Max(rectBottom, yStart + numberOfLines)
		yPos = CSng(yPos + 1.5 * lineHeight)		'Add another line for spacing.
		' The whole entry has already been drawn, so False here only means the next item starts on
		' a new page.
		If yPos > ev.MarginBounds.Bottom Then Return False
		Return True	 'success
	End Function

#End Region

#Region "Context Menu Handlers"

	''' <summary>
	''' Each flag item reads "Clear" when GetCompositeFlag returns 1 for the list and that flag
	''' slot, and "Set" otherwise. The four user flags are relabelled only when they have a label,
	''' which matches the preferences handler showing only those items.
	''' </summary>
	Private Sub cmuMovies_Opened(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmuMovies.Opened
		If GetCompositeFlag(lvMovies, 0, False) = 1 Then cmnuWatched.Text = "Clear Watched" Else cmnuWatched.Text = "Set Watched"
		If GetCompositeFlag(lvMovies, 1, False) = 1 Then cmnuDontWatch.Text = "Clear Don't Watch" Else cmnuDontWatch.Text = "Set Don't Watch"
		If GetCompositeFlag(lvMovies, 2, False) = 1 Then cmnuWatchSoon.Text = "Clear Watch Soon" Else cmnuWatchSoon.Text = "Set Watch Soon"
		If GetCompositeFlag(lvMovies, 3, False) = 1 Then cmnuNew.Text = "Clear New" Else cmnuNew.Text = "Set New"
		If flagLabels(4) IsNot Nothing Then
			If GetCompositeFlag(lvMovies, 4, False) = 1 Then cmnuOpt1.Text = "Clear " & flagLabels(4) Else cmnuOpt1.Text = "Set " & flagLabels(4)
		End If
		If flagLabels(5) IsNot Nothing Then
			If GetCompositeFlag(lvMovies, 5, False) = 1 Then cmnuOpt2.Text = "Clear " & flagLabels(5) Else cmnuOpt2.Text = "Set " & flagLabels(5)
		End If
		If flagLabels(6) IsNot Nothing Then
			If GetCompositeFlag(lvMovies, 6, False) = 1 Then cmnuOpt3.Text = "Clear " & flagLabels(6) Else cmnuOpt3.Text = "Set " & flagLabels(6)
		End If
		If flagLabels(7) IsNot Nothing Then
			If GetCompositeFlag(lvMovies, 7, False) = 1 Then cmnuOpt4.Text = "Clear " & flagLabels(7) Else cmnuOpt4.Text = "Set " & flagLabels(7)
		End If
	End Sub

#End Region

End Class
