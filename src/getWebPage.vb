Option Compare Text

''' <summary>
''' Fetches a page of tagged text, such as &lt;Version&gt;210&lt;/Version&gt;&lt;RTF&gt;...&lt;/RTF&gt;, and
''' steps through its elements: each Read gives the next element's tag and the text that follows it.
''' </summary>
Friend Class getWebPage
    Friend valid As Boolean
    Friend tag As String
    Friend value As String

    Private page As String
    Private pos As Integer

    Friend Sub New(ByVal url As String)
        Try
            Dim request As Net.WebRequest = Net.WebRequest.Create(url)
            request.Method = "GET"
            Using response As Net.WebResponse = request.GetResponse, sr As New IO.StreamReader(response.GetResponseStream)
                page = sr.ReadToEnd
            End Using
            valid = True
        Catch ex As Exception
            valid = False
        End Try
    End Sub

    ''' <summary>
    ''' Steps to the next open or complete tag; close tags, text and unknown tags (comments,
    ''' declarations) are passed over. False after the last element.
    ''' </summary>
    Friend Function Read() As Boolean
        If Not valid Then Return False
        Do
            Dim start As Integer = page.IndexOf("<"c, pos)
            If start = -1 Then Exit Do
            Dim finish As Integer = page.IndexOf(">"c, start)
            If finish = -1 Then Exit Do
            Dim body As String = page.Substring(start + 1, finish - start - 1).Trim
            pos = finish + 1
            Select Case TagType(body)
                Case tagTypeEnum.ttComplete
                    tag = body.TrimEnd("/"c).Trim
                    value = Nothing
                    Return True
                Case tagTypeEnum.ttOpen
                    tag = body.Split(" "c)(0)
                    Dim nextTag As Integer = page.IndexOf("<"c, pos)
                    If nextTag = -1 Then nextTag = page.Length
                    value = page.Substring(pos, nextTag - pos).Trim
                    pos = nextTag
                    Return True
            End Select
        Loop
        pos = page.Length
        Return False
    End Function

    Private Shared Function TagType(ByVal body As String) As tagTypeEnum
        If body = "" Then Return tagTypeEnum.ttText
        If body.StartsWith("/") Then Return tagTypeEnum.ttClose
        If Not Char.IsLetter(body(0)) Then Return tagTypeEnum.ttUnknown
        If body.EndsWith("/") Then Return tagTypeEnum.ttComplete
        Return tagTypeEnum.ttOpen
    End Function
End Class
