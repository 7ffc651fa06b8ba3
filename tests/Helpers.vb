Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shared set-up for the tests: the program's main window, a fresh state, databases and test files
''' in upper-case folders (NormalizeFileName upper-cases file names, and Linux paths are
''' case-sensitive).
''' </summary>
Module Helpers
    Friend ReadOnly DataDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")

    ''' <summary>
    ''' The main window as the program reaches it: the default instance of this thread, with the
    ''' window of the form made before its list's. Under Mono a form shown without a window raises
    ''' Load before the form counts as made on this thread, so a load thread started there could see
    ''' the form needing no Invoke while its list needs one, and LVClear would call itself forever.
    ''' </summary>
    Friend Function MainWindow() As mainForm
        Dim f As mainForm = MovieLibrary.My.MyProject.Forms.mainForm
        theForm = f
        If f.Handle = IntPtr.Zero OrElse f.lvMovies.Handle = IntPtr.Zero Then Throw New InvalidOperationException("The window was not made.")
        Return f
    End Function

    ''' <summary>A fresh program state and an empty upper-case folder.</summary>
    Friend Function Fresh() As String
        CloseDatabase()
        unattended = True
        answerYesOnErrors = True
        index = New ArrayList
        byKey = New Hashtable
        byShowIndex = New Hashtable
        database = Nothing
        DBName = Nothing
        allSeasonEpisodes = False
        displayYear = False
        stripParens = False
        sortList = False
        sortDescending = False
        hideArchived = False
        refreshing = False
        cancel = False
        MLDroid = False
        MLDroidFileName = Nothing
        autoITunes = False
        updateiTunes = False
        iTunesApp = Nothing
        iTunesAttached = False
        exportFields = New Collection
        exportEpisodes = False
        overwrite = 0
        defaultFlag = 8
        parmFilterKind = ""
        dirRedirectFrom = ""
        IDXDirty = False
        machineName = "\\" & Environment.MachineName
        Dim f As mainForm = MainWindow()
        f.lvMovies.Items.Clear()
        f.lbStatus.Items.Clear()
        Dim dir As String = "/MOVIELIBRARYTESTS/" & Guid.NewGuid().ToString("N").ToUpper() & "/"
        Directory.CreateDirectory(dir)
        DBPath = dir
        Return dir
    End Function

    ''' <summary>An empty database opened as File > New leaves it.</summary>
    Friend Sub NewDatabase(ByVal fileName As String)
        DBName = fileName
        IDXName = Path.ChangeExtension(fileName, ".idx")
        fsDB = New FileStream(fileName, FileMode.CreateNew, FileAccess.ReadWrite)
        brDB = New BinaryReader(fsDB)
        bwDB = New BinaryWriter(fsDB)
        bwDB.Write(9)
        bwDB.Write(0)
        bwDB.Write(CByte(0))
        database = New MovieDatabase(100)
        index = New ArrayList
        CallPrivate(MainWindow(), "EnableMenus")
    End Sub

    ''' <summary>A new database in the folder with the named test files imported, in that order.</summary>
    Friend Function Imported(ByVal dir As String, ByVal ParamArray names() As String) As mainForm
        NewDatabase(dir & "LIST.MXA")
        For Each name As String In names
            AddMovie(Copy(name, dir))
        Next
        Return MainWindow()
    End Function

    Friend Sub CloseDatabase()
        If bwDB IsNot Nothing Then bwDB.Close()
        If brDB IsNot Nothing Then brDB.Close()
        If fsDB IsNot Nothing Then fsDB.Close()
        bwDB = Nothing
        brDB = Nothing
        fsDB = Nothing
    End Sub

    ''' <summary>Saves and closes the open database, then opens it again as ReadDatabase does.</summary>
    Friend Sub Reopen()
        SaveDatabase()
        CloseDatabase()
        MainWindow().lvMovies.Items.Clear()
        ReadDatabase()
    End Sub

    ''' <summary>A copy of a test file in the folder, as the program finds it there.</summary>
    Friend Function Copy(ByVal name As String, ByVal dir As String) As String
        Dim target As String = dir & name
        File.Copy(Path.Combine(DataDir, name), target, True)
        Return target
    End Function

    ''' <summary>The episode count of the season entry of the test show.</summary>
    Friend Function SeasonCount() As Integer
        Return CType(index(GetVirtTVShowIndex("Test Show", "1")), IDXData).apd.TVEpisode
    End Function

    Friend Function Listed() As List(Of String)
        Dim titles As New List(Of String)
        For Each lvi As ListViewItem In MainWindow().lvMovies.Items
            titles.Add(lvi.Text.Trim())
        Next
        Return titles
    End Function

    Friend Function Entry(ByVal text As String) As ListViewItem
        For Each lvi As ListViewItem In MainWindow().lvMovies.Items
            If lvi.Text.Trim() = text Then Return lvi
        Next
        Return Nothing
    End Function

    Friend Sub SelectOnly(ByVal ParamArray texts() As String)
        For Each lvi As ListViewItem In MainWindow().lvMovies.Items
            lvi.Selected = Array.IndexOf(texts, lvi.Text.Trim()) >= 0
        Next
    End Sub

    Friend Function Status() As String
        Return String.Join(vbLf, MainWindow().lbStatus.Items.Cast(Of String)())
    End Function

    ''' <summary>Calls a handler or worker routine of the window by name.</summary>
    Friend Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>Answers the next form of type T (that matches) which the code under test shows modally.</summary>
    Friend Sub WhenShown(Of T As Form)(ByVal answer As Action(Of T), Optional ByVal match As Func(Of T, Boolean) = Nothing)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If TypeOf f Is T AndAlso f.Visible AndAlso (match Is Nothing OrElse match(DirectCast(f, T))) Then
                                           timer.Stop()
                                           answer(DirectCast(f, T))
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Answers the next file dialog, folder dialog or message box with that title: types the text
    ''' (a file name) into its box, or makes it the folder that the dialog hands back, and clicks the button.
    ''' </summary>
    Friend Sub WhenAsked(ByVal title As String, ByVal button As String, Optional ByVal text As String = Nothing)
        WhenShown(Of Form)(Sub(f)
                               Dim all As New List(Of Control)
                               Dim walk As Action(Of Control) = Sub(c)
                                                                    all.Add(c)
                                                                    For Each child As Control In c.Controls
                                                                        walk(child)
                                                                    Next
                                                                End Sub
                               walk(f)
                               Dim box As ComboBox = all.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                               If text Is Nothing Then
                               ElseIf box IsNot Nothing Then
                                   box.Text = text
                               Else
                                   Dim tree As TreeView = all.OfType(Of TreeView)().First()
                                   CType(tree.GetType().GetField("parentDialog", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tree), FolderBrowserDialog).SelectedPath = text
                               End If
                               all.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
                           End Sub, Function(f) f.Text = title)
    End Sub

    ''' <summary>
    ''' Runs a job that asks for a folder from its menu and clicks Cancel as soon as the status
    ''' list shows the text.
    ''' </summary>
    Friend Sub CancelOnceShown(ByVal text As String, ByVal menu As ToolStripMenuItem, ByVal folder As String)
        Dim f As mainForm = MainWindow()
        Dim handler As EventHandler = Sub()
                                          If Status().Contains(text) Then f.mnuCancel.PerformClick()
                                      End Sub
        AddHandler f.lbStatus.SelectedIndexChanged, handler
        Try
            WhenAsked("Browse For Folder", "OK", folder)
            menu.PerformClick()
        Finally
            RemoveHandler f.lbStatus.SelectedIndexChanged, handler
        End Try
    End Sub

    Friend Function Key(ByVal k As Keys) As KeyEventArgs
        Return New KeyEventArgs(k)
    End Function
End Module
