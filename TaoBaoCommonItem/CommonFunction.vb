Imports System.Text.RegularExpressions

Public Class CommonFunction
    ''' <summary>
    ''' 去掉HTML标签
    ''' </summary>
    Public Shared Function trimelement(ByVal text As String) As String
        ' Removes each span from < to the next >, so "a<b>c</b>" gives "ac"; an unclosed < stays.
        Return Regex.Replace(text, "<[^>]*>", "")
    End Function
End Class
