''' <summary>
''' 读取页面内容中两个关键字之间的文字
''' </summary>
Public Class ContentAnalyse
    ''' <summary>
    ''' The text between the first startKey and the first endKey after it; an empty startKey is
    ''' the start of the text. "" when either key is not found.
    ''' </summary>
    Public Shared Function ReadString(ByVal content As String, ByVal startKey As String, ByVal endKey As String) As String
        Return ReadString(content, "", startKey, endKey)
    End Function

    ''' <summary>
    ''' The same, with startKey searched only after anchorKey.
    ''' </summary>
    Public Shared Function ReadString(ByVal content As String, ByVal anchorKey As String, ByVal startKey As String, ByVal endKey As String) As String
        Dim ip As Integer = 0
        Return ReadAt(content, anchorKey, startKey, endKey, ip)
    End Function

    ''' <summary>
    ''' Every piece between startKey and endKey in page order, each search going on after the
    ''' previous endKey.
    ''' </summary>
    Public Shared Function ReadStrings(ByVal content As String, ByVal startKey As String, ByVal endKey As String) As List(Of String)
        Return ReadStrings(content, "", startKey, endKey)
    End Function

    Public Shared Function ReadStrings(ByVal content As String, ByVal anchorKey As String, ByVal startKey As String, ByVal endKey As String) As List(Of String)
        Dim reads As New List(Of String)
        Dim ip As Integer = 0
        Dim tmp As String
        Do
            tmp = ReadAt(content, anchorKey, startKey, endKey, ip)
            If ip < 0 Then Return reads
            reads.Add(tmp)
        Loop
    End Function

    ' Searches from ip on; leaves ip just past endKey, or at -1 when a key is not found.
    Private Shared Function ReadAt(ByVal content As String, ByVal anchorKey As String, ByVal startKey As String, ByVal endKey As String, ByRef ip As Integer) As String
        ip = content.IndexOf(anchorKey, ip, StringComparison.Ordinal)
        If ip >= 0 Then ip = content.IndexOf(startKey, ip + anchorKey.Length, StringComparison.Ordinal)
        If ip < 0 Then Return ""
        ip += startKey.Length
        Dim ipend As Integer = content.IndexOf(endKey, ip, StringComparison.Ordinal)
        If ipend < 0 Then
            ip = -1
            Return ""
        End If
        Dim tmp As String = content.Substring(ip, ipend - ip)
        ip = ipend + endKey.Length
        Return tmp
    End Function
End Class
