' Declares the managed side of an MP4 tagging bridge: structures that carry tag values and chapter
' figures, and P/Invoke entry points into libMP4V2.dll and a companion MP4V2VBWrapper.dll. A file
' handle comes back as an IntPtr from MP4Read or MP4Modify, is passed to the tag and chapter
' calls, and is given back with MP4Close. The tag setters take an IntPtr to a tags block, such as
' the one VBMP4TagsAlloc returns, and MP4TagsStore or VBMP4TagsStore writes that block to a file
' handle. Text goes to native code as byte arrays, so callers encode strings themselves.
' GetChapterData is the only method with a body here, and it turns the wrapper's chapter text into
' VBChapterData values. Option Compare Text makes string comparisons in this module
' case-insensitive.
Option Compare Text
Option Strict
Option Explicit

Imports System.Runtime.InteropServices

Module MP4V2Wrapper
    ''' <summary>
    ''' A managed-only chapter record. CompareTo orders by number alone, so Array.Sort puts chapters
    ''' in number order, and title and duration never affect the result.
    ''' </summary>
    Friend Structure VBChapterData
        Implements IComparable

        Friend number As Integer
        Friend title As String
        Friend duration As TimeSpan

        Public Function CompareTo(ByVal x As Object) As Integer Implements IComparable.CompareTo
            ' Throws InvalidCastException when x is any other type, so only VBChapterData values
            ' can be compared.
            Dim comp As VBChapterData = DirectCast(x, VBChapterData)

            ' Chapter 3 against chapter 1 returns 1, so chapter 3 sorts after chapter 1. Equal
            ' numbers fall through and return 0.
            If number > comp.number Then Return 1
            If number < comp.number Then Return -1

            Return 0
        End Function
    End Structure

    Public Structure VBChapters
        Dim numSamples As Integer
        Dim timeScale As Integer
        Dim movieDuration As Long
    End Structure

    ''' <summary>
    ''' VBMP4GetChapterInfo fills this by reference. GetChapterData reads numSamples as the chapter
    ''' count and timeScale as time units per second. Structures are laid out sequentially by
    ''' default, so the field order and the sizes Int32, Int32, Int64 are what native code sees.
    ''' </summary>
    Public Structure VBChapterInfo
        Dim numSamples As Integer
        Dim timeScale As Integer
        Dim duration As Long
    End Structure

    ''' <summary>
    ''' Sequential layout fixes each field's offset by its position. Adding, removing or reordering
    ''' fields moves every later offset that the native side relies on. VBMP4TagsFetch fills the
    ''' string fields as pointers to ANSI text.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure VBMP4Tags
        Dim name As String
        Dim artist As String
        Dim albumArtist As String
        Dim album As String
        Dim grouping As String
        Dim comment As String
        Dim genre As String
        Dim releaseDate As String
        Dim kind As String
        ''' <summary>
        ''' track and disk are embedded inline as two Int16 values each, not as pointers.
        ''' </summary>
        Dim track As trackDisk
        Dim disk As trackDisk
        Dim compilation As Byte
        Dim advisory As Byte
        Dim tvShow As String
        Dim tvNetwork As String
        Dim tvEpisodeID As String
        Dim tvSeason As Integer
        Dim tvEpisode As Integer
        Dim description As String
        Dim longDescription As String
        Dim contentRating As String
        Dim MOVI As String
        Dim sortName As String
        Dim sortArtist As String
        Dim sortAlbumArtist As String
        Dim sortAlbum As String
        Dim sortTVShow As String
        Dim copyright As String
        Dim encodingTool As String
        Dim encodedBy As String
        Dim podcast As Byte
        Dim keywords As String
        Dim category As String
        Dim gapless As Byte
        Dim HD As Byte
        Dim ContentID As Integer
        Dim keywordTitle As String
    End Structure

    ''' <summary>
    ''' Index then total, as two 16-bit values. MP4TagsSetTrack and MP4TagsSetDisk take it ByRef, so
    ''' native code receives a pointer to this pair.
    ''' </summary>
    Public Structure trackDisk

        Dim index As Int16
        Dim total As Int16
    End Structure

#Region "Declarations"

    ''' <summary>
    ''' The Boolean return is marshalled from a 4-byte Win32 BOOL.
    ''' </summary>
    <DllImport("kernel32.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Function IsDebuggerPresent() As Boolean
    End Function

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4LogSetLevel(logLevel As Integer)
    End Sub

    ''' <summary>
    ''' The path is passed as a pointer to the first byte of the array, so the caller's encoding
    ''' reaches native code unchanged. The IntPtr returned is the handle every file-level call below
    ''' expects.
    ''' </summary>
    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function MP4Read(filename As Byte()) As IntPtr
    End Function

    ''' <summary>
    ''' Gives a handle in the same form as MP4Read, and it is later closed with MP4Close.
    ''' </summary>
    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function MP4Modify(filename As Byte(), verbosity As Integer, flags As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Takes the source path and the target path as two separately encoded byte arrays.
    ''' </summary>
    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function MP4Optimize(filename() As Byte, newname() As Byte, verbosity As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Each text setter takes the tags block pointer and raw bytes rather than a String, so no
    ''' CharSet conversion applies to the value.
    ''' </summary>
    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetName(tags As IntPtr, name() As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetArtist(tags As IntPtr, name() As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetAlbum(tags As IntPtr, name() As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetAlbumArtist(tags As IntPtr, name() As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetReleaseDate(tags As IntPtr, name() As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetGenre(tags As IntPtr, name() As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetDescription(tags As IntPtr, name() As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetLongDescription(tags As IntPtr, name() As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetTVShow(tags As IntPtr, name As Byte())
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetTVNetwork(tags As IntPtr, name As Byte())
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetTVEpisodeID(tags As IntPtr, name As Byte())
    End Sub

    ''' <summary>
    ''' ByRef passes a pointer to the integer, and native code reads the value through it.
    ''' </summary>
    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetTVSeason(tags As IntPtr, ByRef id As Integer)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetTVEpisode(tags As IntPtr, ByRef id As Integer)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetSortName(tags As IntPtr, name As Byte())
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetSortAlbumArtist(tags As IntPtr, name As Byte())
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetSortAlbum(tags As IntPtr, name As Byte())
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetSortArtist(tags As IntPtr, name As Byte())
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetSortTVShow(tags As IntPtr, name As Byte())
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetCopyright(tags As IntPtr, name As Byte())
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetEncodingTool(tags As IntPtr, name As Byte())
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetEncodedBy(tags As IntPtr, name As Byte())
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetKeywords(tags As IntPtr, name As Byte())
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetCategory(tags As IntPtr, name As Byte())
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetGrouping(tags As IntPtr, name As Byte())
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetComments(tags As IntPtr, name As Byte())
    End Sub

    ''' <summary>
    ''' These setters pass a pointer to a single byte.
    ''' </summary>
    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetContentRating(tags As IntPtr, ByRef id As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetPodcast(tags As IntPtr, ByRef id As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetGapless(tags As IntPtr, ByRef id As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetMediaType(tags As IntPtr, ByRef id As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetCompilation(tags As IntPtr, ByRef id As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetTrack(tags As IntPtr, ByRef id As trackDisk)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetDisk(tags As IntPtr, ByRef id As trackDisk)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetHDVideo(tags As IntPtr, ByRef id As Byte)
    End Sub

    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsSetContentID(tags As IntPtr, ByRef id As Integer)
    End Sub

    ''' <summary>
    ''' flags is handed straight to native code, and no value for it is defined in this module.
    ''' </summary>
    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsRemoveArtwork(tags As IntPtr, flags As Integer)
    End Sub

    ''' <summary>
    ''' Writes the tags block into the file the handle refers to. Setter calls only change the block
    ''' until this runs.
    ''' </summary>
    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4TagsStore(tags As IntPtr, file As IntPtr)
    End Sub

    ''' <summary>
    ''' Gives the handle back to the library. The IntPtr must not be passed to any call after this.
    ''' </summary>
    <DllImport("libMP4V2.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub MP4Close(file As IntPtr)
    End Sub

    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function VBMP4SetDebugLevel(dl As Integer) As Integer
    End Function

    ''' <summary>
    ''' Returns a tags block pointer for the MP4TagsSet calls and the Store calls.
    ''' </summary>
    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function VBMP4TagsAlloc() As IntPtr
    End Function

    ''' <summary>
    ''' Fills the structure in place through ByRef. VBMP4TagsFree takes the same structure ByRef
    ''' afterwards.
    ''' </summary>
    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4TagsFetch(ByRef vb As VBMP4Tags, file As IntPtr)
    End Sub

    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4TagsStore(tags As IntPtr, file As IntPtr)
    End Sub

    ''' <summary>
    ''' Native code writes into the caller's array, so the array must be allocated before the call.
    ''' </summary>
    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function VBMP4GetCoverArt(buff As Byte()) As Integer
    End Function

    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4SetKeywordTitle(buff As Byte())
    End Sub

    ''' <summary>
    ''' These setters take the file handle directly rather than a tags block.
    ''' </summary>
    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4SetRating(buff As Byte(), file As IntPtr)
    End Sub

    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4SetMOVI(buff As Byte(), file As IntPtr)
    End Sub

    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4SetKind(buff As Byte(), file As IntPtr)
    End Sub

    ''' <summary>
    ''' A byte array carries no length to native code, so len supplies it.
    ''' </summary>
    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4SetCoverArt(buff As Byte(), len As Integer)
    End Sub

    ''' <summary>
    ''' The Clear calls take no arguments, so whatever they change is held inside the wrapper DLL.
    ''' </summary>
    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4ClearContentRating()
    End Sub

    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4ClearPodcast()
    End Sub

    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4ClearGapless()
    End Sub

    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4ClearCompilation()
    End Sub

    ''' <summary>
    ''' Writes the chapter count, time scale and duration into ci by reference.
    ''' </summary>
    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4GetChapterInfo(file As IntPtr, ByRef ci As VBChapterInfo)
    End Sub

    ''' <summary>
    ''' Returns a pointer to ANSI text owned by the wrapper, which GetChapterData copies before
    ''' calling VBMP4FreeChapterData.
    ''' </summary>
    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function VBMP4GetChapterData(file As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' The chapters of an open file, numbered from 1, each with its title and duration; Nothing
    ''' when it has none. VBMP4GetChapterData gives a line for each chapter: its duration in the
    ''' time scale's units, a tab, then its title. The text stays the library's, which
    ''' VBMP4FreeChapterData lets go once it is copied.
    ''' </summary>
    Friend Function GetChapterData(file As IntPtr) As VBChapterData()
        ' New zeroes every field, so if nothing is written back the check below returns Nothing.
        Dim ci As New VBChapterInfo
        VBMP4GetChapterInfo(file, ci)
        ' A positive timeScale is required because the duration below divides by it.
        If ci.numSamples <= 0 OrElse ci.timeScale <= 0 Then Return Nothing

        ' PtrToStringAnsi copies the native text into a managed string. Lines are split on LF
        ' only, and lines beyond numSamples are ignored. The text must contain at least numSamples
        ' lines, or lines(i) throws.
        Dim lines() As String = Marshal.PtrToStringAnsi(VBMP4GetChapterData(file)).Split(ControlChars.Lf)
        ' The free happens only after the copy, so lines no longer depends on the native buffer.
        ' Freeing it first would leave the read pointing at released memory.
        VBMP4FreeChapterData()
        ' The upper bound is numSamples - 1, so the array holds exactly numSamples chapters.
        Dim chapters(ci.numSamples - 1) As VBChapterData
        For i As Integer = 0 To ci.numSamples - 1
            ' The limit of 2 keeps later tabs inside the title. For example,
            ' "90000<TAB>Part<TAB>One" gives "90000" and "Part<TAB>One". A line with no tab leaves
            ' fields(1) missing, and that throws.
            Dim fields() As String = lines(i).Split(New Char() {ControlChars.Tab}, 2)
            chapters(i).number = i + 1
            ' Dividing a Long by an Integer with / gives a Double. For example, 90000 units at a
            ' time scale of 600 is 150 seconds, which is 2:30. A non-numeric first field makes
            ' Long.Parse throw FormatException.
            chapters(i).duration = TimeSpan.FromSeconds(Long.Parse(fields(0)) / ci.timeScale)
            chapters(i).title = fields(1)
        Next
        Return chapters
    End Function

    ''' <summary>
    ''' The String array is marshalled as an array of ANSI pointers, with dur parallel to it, and
    ''' numChaps gives the count native code reads from both.
    ''' </summary>
    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function VBMP4SetChapterData(file As IntPtr, ci() As String, dur() As Long, numChaps As Integer) As Boolean
    End Function

    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4FreeChapterData()
    End Sub

    ''' <summary>
    ''' Takes the same structure that VBMP4TagsFetch filled, by reference.
    ''' </summary>
    <DllImport("MP4V2VBWrapper.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Sub VBMP4TagsFree(ByRef vb As VBMP4Tags)
    End Sub

#End Region

End Module
