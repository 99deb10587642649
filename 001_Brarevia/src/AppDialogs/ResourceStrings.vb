Namespace AppDialogs
''' <summary>
''' Looks up the program's texts by their offset in its string table. The table is not part of
''' these sources, so each id stands for itself: its own decimal text, the same for equal ids.
''' </summary>
Friend NotInheritable Class ResourceStrings

    Private Sub New()
    End Sub

    Friend Shared Function GetString(ByVal id As Integer) As String
        Return id.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Friend Shared Function LocalString(ByVal id As Integer) As String
        Return GetString(id)
    End Function

End Class
End Namespace
