Module StringExtensions
    ' Replace substring with ignore case comparison
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Replace(ByVal source As String, ByVal oldString As String, _
       ByVal newString As String, ByVal comp As StringComparison) As String
        ' Only the first match is replaced. An empty oldString matches at index 0, so newString is
        ' inserted at the start.
        Dim index As Integer = source.IndexOf(oldString, comp)

        ' Determine if we found a match
        Dim MatchFound As Boolean = (index >= 0)

        If (MatchFound) Then
            ' Remove the old text
            source = source.Remove(index, oldString.Length)

            ' Insert the replacement text
            source = source.Insert(index, newString)
        End If

        ' Return the modified source
        Return source
    End Function

End Module
