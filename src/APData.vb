' Holds the metadata for one catalogue entry and stores it as a tagged binary record: each field
' is a field number (read back as one byte) followed by its value, and an EndOfFile byte ends the
' record. Write and the FieldWrite overloads produce that layout, and Read calls FieldRead field
' by field to rebuild it, so both sides must agree on each field's value type. ReadAt, WriteAt and
' WriteAtEnd position the shared stream under the syncAPDPos lock, while Read and Write take
' syncAPD. Option Compare Text makes string = and <> in this file case-insensitive.
Option Compare Text


Partial Public Class APData
  ''' <summary>
  ''' When set, Write stores episode 0 in place of TVEpisode.
  ''' </summary>
  Public VirtualTVShow As Boolean
  ''' <summary>
  ''' Stream position of the record's first field, set by Read after it skips padding and by Write
  ''' just before the first field.
  ''' </summary>
  Public offset As Long

  Public Filename As String
  ''' <summary>
  ''' Not part of the stored record; Write never writes it and FieldRead never reads it, and only
  ''' Clone carries it over.
  ''' </summary>
  Public NewFilename As String
  Public Kind As String
  Public Title As String
  Public Director As String
  Public Producer As String
  Public Screenwriter As String
  Public Cast As String
  Public Actors As String
  Public MovieDate As String
  Public Rating As String
  Public Genre As String
  Public TVShow As String
  Public TVSeason As Integer
  Public TVEpisodeID As String
  Public TVEpisode As Integer
  Public TVNetwork As String
  Public ShortDescription As String
  Public LongDescription As String
  Public duration As TimeSpan
  ''' <summary>
  ''' Loaded only by a full read. Write stores no cover when this is Nothing, so a record read
  ''' without fullRead and written back loses its cover.
  ''' </summary>
  Public Cover As Image
  Friend Chapters() As chapterData
  Public HD As Boolean
  Public CNID As Int32
  Public flags As Byte
  ''' <summary>
  ''' Set once the record has been read with fullRead, meaning the cover was decoded rather than
  ''' skipped.
  ''' </summary>
  Public ReadInFull As Boolean

  ''' <summary>
  ''' Two entries match when both Title and MovieDate match, compared case-insensitively, so "Alien"
  ''' and "ALIEN" with the same MovieDate are equal; no other field counts.
  ''' </summary>
  Public Shared Operator =(ByVal a1 As APData, ByVal a2 As APData) As Boolean
    If a1.Title = a2.Title And a1.MovieDate = a2.MovieDate Then
      Return True
    Else
      Return False
    End If
  End Operator

  Public Shared Operator <>(ByVal a1 As APData, ByVal a2 As APData) As Boolean
    Return Not (a1 = a2)
  End Operator

  Friend Function Read(ByVal br As IO.BinaryReader, Optional ByVal fullRead As Boolean = False) As Boolean
    Try
      SyncLock [Global].syncAPD

        ' End bytes before a record fill the rest of a slot that a shorter record was written into.
        While br.PeekChar() = FieldNumber.EndOfFile
          br.ReadByte()
        End While
        ' Taken after the padding loop, so after ReadAt(br, 100) over three padding bytes, offset
        ' is 103 rather than 100.
        offset = br.BaseStream.Position
        ' FieldRead consumes the EndOfFile byte before returning False, so the stream is left just
        ' past the record.
        While FieldRead(br, fullRead)
        End While
      End SyncLock
    Catch ex0 As ObjectDisposedException
      Return False
    Catch ex As Exception
      LogError("Error reading entry " & Title & ".  Error = " & ex.Message)
      Return False
    End Try

    If fullRead Then ReadInFull = True

    If Title Is Nothing OrElse Title = "" Then Return False
    Return True
  End Function

  Public Function ReadAt(ByVal br As IO.BinaryReader, ByVal offset As Long, Optional ByVal fullRead As Boolean = False) As Boolean
    ' Holding syncAPDPos across the seek and the read keeps another caller from moving the shared
    ' stream in between; offset here is the parameter, not the field.
    SyncLock [Global].syncAPDPos
      Try
        br.BaseStream.Seek(offset, IO.SeekOrigin.Begin)
        Return Read(br, fullRead)
      Catch ex0 As ObjectDisposedException
        Return False
      Catch ex As Exception
        ' After logging, the function ends without a Return and so gives its default result,
        ' False.
        LogError("Error reading entry at position " & offset)
      End Try
    End SyncLock
  End Function

  Friend Sub WriteAt(ByVal bw As IO.BinaryWriter, ByVal o As Long)
    ' Monitor locks are re-entrant, so the nested ReadAt can take syncAPDPos again on this thread.
    SyncLock [Global].syncAPDPos
      Try
        ' The record that the slot holds now ends where reading it stops.
        Dim held As New APData
        held.ReadAt(New IO.BinaryReader(bw.BaseStream), o)
        Dim heldEnd As Long = bw.BaseStream.Position
        ' Example: a 60-byte old record at 500 ends at 560; a 45-byte new one ends at 545, and
        ' bytes 545 to 559 become EndOfFile bytes that Read skips as padding.
        bw.BaseStream.Seek(o, IO.SeekOrigin.Begin)
        Write(bw)
        ' End bytes fill the rest of it, so no bytes of that record are left to read. A record that
        ' Write refused wrote nothing and leaves the slot as it was.
        While bw.BaseStream.Position > o AndAlso bw.BaseStream.Position < heldEnd
          bw.Write(FieldNumber.EndOfFile)
        End While
      Catch ex0 As ObjectDisposedException
        Return
      End Try
    End SyncLock
  End Sub

  Friend Sub WriteAtEnd(ByVal bw As IO.BinaryWriter)
    SyncLock [Global].syncAPDPos
      Try
        ' Seeking one byte back from the end makes the new record overwrite the stream's last
        ' byte; the extra EndOfFile written after it becomes the new last byte, which the next
        ' append overwrites in turn.
        bw.Seek(-1, IO.SeekOrigin.[End])
        Write(bw)
        bw.Write(FieldNumber.EndOfFile)
      Catch ex0 As ObjectDisposedException
        Return
      End Try
    End SyncLock
  End Sub

  Friend Sub Write(ByVal bw As IO.BinaryWriter)
    Dim ms As New IO.MemoryStream
    Try
      SyncLock [Global].syncAPD
        ' A Nothing string compares equal to "" in VB, so a Title of Nothing is refused too, and
        ' nothing is written.
        If Title = "" Then
          If Filename <> "" Then
            LogError("Cannot have an entry with no title.  Filename = " & Filename)
          Else
            LogError("Cannot have an entry with no title.")
          End If
          Exit Sub
        End If
        ' Set after the title check, so a refused record leaves offset unchanged.
        offset = bw.BaseStream.Position
        FieldWrite(bw, Title, FieldNumber.title)
        FieldWrite(bw, Kind, FieldNumber.kind)
        FieldWrite(bw, Director, FieldNumber.director)
        FieldWrite(bw, Producer, FieldNumber.producer)
        FieldWrite(bw, Screenwriter, FieldNumber.screenwriter)
        FieldWrite(bw, Actors, FieldNumber.actors)
        FieldWrite(bw, Cast, FieldNumber.cast)
        FieldWrite(bw, MovieDate, FieldNumber.movieDate)
        FieldWrite(bw, Rating, FieldNumber.rating)
        FieldWrite(bw, Genre, FieldNumber.genre)
        FieldWrite(bw, TVShow, FieldNumber.tvShow)
        ' Integer, Boolean, Byte and Double fields are always written, even when zero; only the
        ' string overload skips empty values.
        FieldWrite(bw, TVSeason, FieldNumber.TVSeason)
        FieldWrite(bw, TVEpisodeID, FieldNumber.TVEpisodeID)
        If VirtualTVShow Then
          FieldWrite(bw, 0, FieldNumber.TVEpisode)
        Else
          FieldWrite(bw, TVEpisode, FieldNumber.TVEpisode)
        End If
        FieldWrite(bw, TVNetwork, FieldNumber.tvNetwork)
        FieldWrite(bw, ShortDescription, FieldNumber.shortDescription)
        FieldWrite(bw, LongDescription, FieldNumber.longDescription)
        FieldWrite(bw, HD, FieldNumber.hd)
        FieldWrite(bw, CNID, FieldNumber.cnid)
        ' Chapter layout: field number, count, then for each chapter its number, its title
        ' ("blank" when Nothing), and hours, minutes and seconds, which FieldRead reads as three
        ' Int32 values into New TimeSpan(h, m, s).
        If Chapters IsNot Nothing Then
          bw.Write(FieldNumber.Chapters)
          bw.Write(Chapters.Length)
          For Each ch In Chapters
            bw.Write(ch.number)
            If ch.title IsNot Nothing Then bw.Write(ch.title) Else bw.Write("blank")
            bw.Write(ch.duration.Hours)
            bw.Write(ch.duration.Minutes)
            bw.Write(ch.duration.Seconds)
          Next
        End If
        If Cover IsNot Nothing Then
          bw.Write(FieldNumber.cover)
          ' The cover is re-encoded as JPEG on every write, then stored as an Int32 byte count
          ' followed by the bytes.
          Cover.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
          Dim buffer() As Byte = ms.ToArray
          bw.Write(buffer.Length)
          bw.Write(buffer, 0, buffer.Length)
        End If
        FieldWrite(bw, flags, FieldNumber.Flags)
        FieldWrite(bw, Filename, FieldNumber.filename)
        ' Duration is stored as total seconds in a Double, so 90.5 seconds reads back as 1 minute
        ' 30.5 seconds.
        FieldWrite(bw, duration.TotalSeconds, FieldNumber.duration)
        bw.Write(FieldNumber.EndOfFile)
      End SyncLock
    Catch ex As Exception
      LogError("Error writing database entry " & Title & ".  Error = " & ex.Message)
    End Try
  End Sub

  Friend Function FieldRead(ByVal br As IO.BinaryReader, ByVal fullRead As Boolean) As Boolean
    ' Reads one field as Write wrote it: the field number, then its value.
    If br.BaseStream.Position >= br.BaseStream.Length Then Return False
    Select Case CType(br.ReadByte(), FieldNumber)
      Case FieldNumber.Title : Title = br.ReadString()
      Case FieldNumber.Kind : Kind = br.ReadString()
      Case FieldNumber.Director : Director = br.ReadString()
      Case FieldNumber.Producer : Producer = br.ReadString()
      Case FieldNumber.Screenwriter : Screenwriter = br.ReadString()
      Case FieldNumber.Actors : Actors = br.ReadString()
      Case FieldNumber.Cast : Cast = br.ReadString()
      Case FieldNumber.MovieDate : MovieDate = br.ReadString()
      Case FieldNumber.Rating : Rating = br.ReadString()
      Case FieldNumber.Genre : Genre = br.ReadString()
      Case FieldNumber.TVShow : TVShow = br.ReadString()
      Case FieldNumber.TVSeason : TVSeason = br.ReadInt32()
      Case FieldNumber.TVEpisodeID : TVEpisodeID = br.ReadString()
      Case FieldNumber.TVEpisode : TVEpisode = br.ReadInt32()
      Case FieldNumber.TVNetwork : TVNetwork = br.ReadString()
      Case FieldNumber.ShortDescription : ShortDescription = br.ReadString()
      Case FieldNumber.LongDescription : LongDescription = br.ReadString()
      Case FieldNumber.HD : HD = br.ReadBoolean()
      Case FieldNumber.CNID : CNID = br.ReadInt32()
      Case FieldNumber.Flags : flags = br.ReadByte()
      Case FieldNumber.Filename : Filename = br.ReadString()
      Case FieldNumber.Duration : duration = TimeSpan.FromSeconds(br.ReadDouble())
      ' A count of 0 declares chs(-1), an empty array, so Chapters becomes empty rather than
      ' Nothing.
      Case FieldNumber.Chapters
        Dim count As Integer = br.ReadInt32()
        Dim chs(count - 1) As chapterData
        For i As Integer = 0 To count - 1
          chs(i).number = br.ReadInt32()
          chs(i).title = br.ReadString()
          chs(i).duration = New TimeSpan(br.ReadInt32(), br.ReadInt32(), br.ReadInt32())
        Next
        Chapters = chs
      Case FieldNumber.Cover
        Dim length As Integer = br.ReadInt32()
        ' Without fullRead the image bytes are skipped by seeking past them, and Cover keeps
        ' whatever it held.
        If fullRead Then
          Cover = New Bitmap(New IO.MemoryStream(br.ReadBytes(length)))
        Else
          br.BaseStream.Seek(length, IO.SeekOrigin.Current)
        End If
      ' An unlisted field number ends the record the same way.
      Case Else
        ' EndOfFile ends the record.
        Return False
    End Select
    Return True
  End Function

  Friend Sub FieldWrite(ByVal bw As IO.BinaryWriter, ByVal s As String, ByVal fn As FieldNumber)
    ' Nothing or empty strings are left out entirely, so on reading, that member keeps whatever
    ' value it already had.
    If s Is Nothing OrElse s = "" Then Exit Sub
    bw.Write(fn)
    bw.Write(s)
  End Sub

  Friend Sub FieldWrite(ByVal bw As IO.BinaryWriter, ByVal i As Int32, ByVal fn As FieldNumber)
    bw.Write(fn)
    bw.Write(i)
  End Sub

  Friend Sub FieldWrite(ByVal bw As IO.BinaryWriter, ByVal d As Double, ByVal fn As FieldNumber)
    bw.Write(fn)
    bw.Write(d)
  End Sub

  Friend Sub FieldWrite(ByVal bw As IO.BinaryWriter, ByVal b As Byte, ByVal fn As FieldNumber)
    bw.Write(fn)
    bw.Write(b)
  End Sub

  Friend Sub FieldWrite(ByVal bw As IO.BinaryWriter, ByVal b As Boolean, ByVal fn As FieldNumber)
    bw.Write(fn)
    bw.Write(b)
  End Sub

  Friend Function Clone() As APData
    ' Copies every field declared here, including offset and ReadInFull, so the copy refers to the
    ' same stored record.
    Dim apd2 As New APData

    apd2.VirtualTVShow = VirtualTVShow
    apd2.offset = offset
    apd2.Filename = Filename
    apd2.NewFilename = NewFilename
    apd2.Kind = Kind
    apd2.Title = Title
    apd2.Director = Director
    apd2.Producer = Producer
    apd2.Screenwriter = Screenwriter
    apd2.Cast = Cast
    apd2.Actors = Actors
    apd2.MovieDate = MovieDate
    apd2.Rating = Rating
    apd2.Genre = Genre

    apd2.TVShow = TVShow
    apd2.TVSeason = TVSeason
    apd2.TVEpisodeID = TVEpisodeID
    apd2.TVEpisode = TVEpisode
    apd2.TVNetwork = TVNetwork

    apd2.ShortDescription = ShortDescription
    apd2.LongDescription = LongDescription
    apd2.duration = duration

    apd2.HD = HD
    apd2.CNID = CNID

    ' Cover is assigned by reference, so both entries share one Image object.
    apd2.Cover = Cover
    ' Array.Clone gives the copy its own array, so replacing an element in one leaves the other
    ' alone; Nothing stays Nothing.
    If Chapters IsNot Nothing Then apd2.Chapters = CType(Chapters.Clone, chapterData())
    apd2.flags = flags

    apd2.ReadInFull = ReadInFull

    Return apd2
  End Function

End Class
