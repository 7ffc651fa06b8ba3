' Starts up and shuts down the main window. Load gathers arguments, preferences, genres and saved
' settings, removes a leftover setup file, optionally checks for updates, and builds the movie
' list's status icons from embedded resources. It then opens the startup file, reads this
' machine's shares and, when a database name is known, reads the database on a background STA
' thread. loadComplete links the two handlers: Load sets it at once when there is no database, and
' closing polls it while raising stopFill and dontSave.
Option Compare Text

Imports MovieLibrary.[Global]
Imports System.Management
Imports iTunesLib
Imports System.IO
Imports System.Threading
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic.FileIO
Imports System.Security.Permissions

Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        theForm = Me
        ' Directory.GetCurrentDirectory gives the working directory, which need not be the
        ' executable's folder; the trailing backslash lets file names be appended directly.
        ExePath = Directory.GetCurrentDirectory & "\"
        ProcessArgs()
        ReadPreferences()
        ReadGenres()
        ' The log is opened only when arguments or preferences supplied a non-empty DBPath.
        If DBPath IsNot Nothing AndAlso DBPath <> "" Then


            OpenLogFile()
        End If
        Try
            ' A failed delete, such as a file still in use, is only logged and loading continues.
            If File.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\MovieLibrary\MovieLibrarySetup.exe") Then
                File.Delete(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\MovieLibrary\MovieLibrarySetup.exe")
            End If
        Catch ex As Exception
            LogError("Could not delete previous setup file.")
        End Try


        If checkForUpdates Then
            LookForUpdates(False)
        End If
        Dim img As Bitmap
        Dim strm1 As Stream
        Dim asm As System.Reflection.Assembly = Me.[GetType]().Assembly
        Dim gr As Graphics
        ' If a resource name does not match, GetManifestResourceStream returns Nothing and the
        ' Bitmap constructor throws, ending Load before the database read starts.
        strm1 = asm.GetManifestResourceStream("MovieLibrary.Watched.jpg")
        img = New Bitmap(strm1)
        strm1.Close()
        gr = Me.CreateGraphics()
        gr.DrawImage(img, 0, 0)

        Dim img1 As Bitmap
        Dim strm2 As Stream
        strm2 = asm.GetManifestResourceStream("MovieLibrary.DontWatch.jpg")
        img1 = New Bitmap(strm2)
        strm2.Close()
        gr = Me.CreateGraphics()
        gr.DrawImage(img1, 0, 0)

        Dim img2 As Bitmap
        Dim strm3 As Stream
        strm3 = asm.GetManifestResourceStream("MovieLibrary.WatchSoon.jpg")
        img2 = New Bitmap(strm3)
        strm3.Close()
        gr = Me.CreateGraphics()
        gr.DrawImage(img2, 0, 0)

        Dim img3 As Bitmap
        Dim strm4 As Stream
        strm4 = asm.GetManifestResourceStream("MovieLibrary.New.jpg")
        img3 = New Bitmap(strm4)
        strm4.Close()
        gr = Me.CreateGraphics()
        gr.DrawImage(img3, 0, 0)

        Dim img4 As Bitmap
        Dim strm5 As Stream
        strm5 = asm.GetManifestResourceStream("MovieLibrary.Opt1.bmp")
        img4 = New Bitmap(strm5)
        strm5.Close()
        gr = Me.CreateGraphics()
        gr.DrawImage(img4, 0, 0)

        Dim img5 As Bitmap
        Dim strm6 As Stream
        strm6 = asm.GetManifestResourceStream("MovieLibrary.Opt2.bmp")
        img5 = New Bitmap(strm6)
        strm6.Close()
        gr = Me.CreateGraphics()
        gr.DrawImage(img5, 0, 0)


        Dim img6 As Bitmap
        Dim strm7 As Stream
        strm7 = asm.GetManifestResourceStream("MovieLibrary.Opt3.bmp")
        img6 = New Bitmap(strm7)
        strm7.Close()
        gr = Me.CreateGraphics()
        gr.DrawImage(img6, 0, 0)

        Dim img7 As Bitmap
        Dim strm8 As Stream
        strm8 = asm.GetManifestResourceStream("MovieLibrary.Opt4.bmp")
        img7 = New Bitmap(strm8)
        strm8.Close()
        gr = Me.CreateGraphics()
        gr.DrawImage(img7, 0, 0)

        ' Adding in this order fixes each icon's index in lvImageList, 0 for Watched through 7 for
        ' Opt4; the integer keys become the strings "0" to "7".
        lvImageList.Images.Add(0, img)
        lvImageList.Images.Add(1, img1)
        lvImageList.Images.Add(2, img2)
        lvImageList.Images.Add(3, img3)
        lvImageList.Images.Add(4, img4)
        lvImageList.Images.Add(5, img5)
        lvImageList.Images.Add(6, img6)
        lvImageList.Images.Add(7, img7)
        lvMovies.SmallImageList = lvImageList

        ' Left and Top default to -1 and Height and Width to 0, so a missing size setting fails
        ' the check below and the designer geometry is kept.
        Dim loadTop As Integer = -1
        Dim loadHeight As Integer
        Dim loadWidth As Integer
        Dim loadLeft As Integer = -1
        Dim loadStr As String

        loadStr = GetSetting(sectionName, "Height")
        If Not (loadStr Is Nothing) And IsNumeric(loadStr) Then loadHeight = CInt(loadStr)
        loadStr = GetSetting(sectionName, "Width")
        If Not (loadStr Is Nothing) And IsNumeric(loadStr) Then loadWidth = CInt(loadStr)
        loadStr = GetSetting(sectionName, "Left")
        If Not (loadStr Is Nothing) And IsNumeric(loadStr) Then loadLeft = CInt(loadStr)
        loadStr = GetSetting(sectionName, "Top")
        If Not (loadStr Is Nothing) And IsNumeric(loadStr) Then loadTop = CInt(loadStr)
        ' The window is restored only if it is larger than 50 pixels each way and part of it lies
        ' right of and below zero: Left -1000 with Width 1800 gives 800 and is restored, while
        ' Left -1900 gives -100 and is not.
        If loadHeight > 50 AndAlso loadWidth > 50 AndAlso (loadTop + loadHeight) > 0 AndAlso (loadLeft + loadWidth) > 0 Then
            Me.Height = loadHeight
            Me.Width = loadWidth
            Me.Left = loadLeft
            Me.Top = loadTop
        End If
        loadStr = GetSetting(sectionName, "AnswerYes")
        ' TryParse sets answerYesOnErrors to False when the setting is missing or not a Boolean.
        Boolean.TryParse(loadStr, answerYesOnErrors)

        exportPath = GetSetting(sectionName, "ExportPath")
        exportType = GetSetting(sectionName, "ExportType")
        OpenStartupFile()

        [Global].machineName = System.Environment.MachineName
        Try
            ' Shares are read with the bare machine name; the \\ prefix is added afterwards, so
            ' later code sees the UNC form.
            GetShares([Global].machineName)
        Catch ex As Exception
            LogStatus("Could not read the shares of " & [Global].machineName & ".  Error = " & ex.Message)
        End Try
        [Global].machineName = "\\" & [Global].machineName
        backupPath = GetSetting(sectionName, "backupPath")
        archivePath = GetSetting(sectionName, "archivePath")
        If Not DBName Is Nothing AndAlso DBName <> "" Then
            DisplayDBName = Path.GetFileNameWithoutExtension(DBName)
            tFill = New Thread(AddressOf ReadDatabase)
            ' The apartment state must be set before Start, since it cannot change once the thread
            ' runs.
            tFill.SetApartmentState(ApartmentState.STA)
            tFill.Start()
        Else
            ' With no database there is nothing to load, so closing will not wait.
            loadComplete = True
        End If

    End Sub

    Private Sub mainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        cancel = True
        ' While loading is unfinished, the reader is asked to stop without saving, then
        ' loadComplete is polled once a second for at most six tries, about six seconds. e.Cancel
        ' is never set, so the close always proceeds.
        If Not loadComplete Then
            dontSave = True
            stopFill = True
            For ix As Integer = 0 To 5
                If loadComplete Then
                    Exit For
                End If
                Thread.Sleep(1000)
            Next

        End If
    End Sub
End Class
