Option Compare Text

''' <summary>
''' The records of an .mxa held in memory while ReadDB and CreateIDX rebuild its index.
''' </summary>
Friend Class MovieDatabase
    Private ReadOnly records As List(Of APData)

    Public Sub New(ByVal capacity As Integer)
        records = New List(Of APData)(capacity)
    End Sub

    Public Function Add(ByVal apd As APData) As Integer
        records.Add(apd)
        Return records.Count - 1
    End Function

    Public Sub RemoveAt(ByVal i As Integer)
        records.RemoveAt(i)
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return records.Count
        End Get
    End Property

    Default Public Property Item(ByVal i As Integer) As APData
        Get
            Return records(i)
        End Get
        Set(ByVal value As APData)
            records(i) = value
        End Set
    End Property

    Public Function GetEnumerator() As IEnumerator(Of APData)
        Return records.GetEnumerator()
    End Function

    ''' <summary>
    ''' The index of the first live record equal to apd (same title and date; flags 255 marks a
    ''' deleted one), or with virtualShow the index of the season entry of apd's show and season;
    ''' -1 when there is none.
    ''' </summary>
    Public Function Contains(ByVal apd As APData, Optional ByVal virtualShow As Boolean = False) As Integer
        For i As Integer = 0 To records.Count - 1
            Dim r As APData = records(i)
            If virtualShow Then
                If r.VirtualTVShow AndAlso r.TVShow = apd.TVShow AndAlso r.TVSeason = apd.TVSeason Then Return i
            ElseIf r = apd AndAlso r.flags <> 255 Then
                Return i
            End If
        Next
        Return -1
    End Function
End Class
