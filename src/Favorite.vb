'お気に入り1件（パスと追加日）。日付順（古いものから）に並ぶ
Public Class Favorite
    Implements IComparable(Of Favorite)

    Public Property Path As String
    Public Property AddDate As Date

    Public Sub New(iPath As String)
        Me.Path = iPath
        ' Now is local time, the same kind that the parsing constructor produces.
        Me.AddDate = Now
    End Sub

    'お気に入りファイルに書かれた形式（yyyy/MM/dd HH:mm:ss）の日付を読む
    Public Sub New(iPath As String, iAddDate As String)
        Me.Path = iPath
        ' Because the provider is Nothing, "/" and ":" in the format are the current culture's
        ' date and time separators. Text in any other shape throws FormatException.
        Me.AddDate = Date.ParseExact(iAddDate, "yyyy/MM/dd HH:mm:ss", Nothing)
    End Sub

    Public Function CompareTo(iOther As Favorite) As Integer Implements IComparable(Of Favorite).CompareTo
        ' Sorting compares only AddDate, so favourites list oldest first. Two entries added in the
        ' same second compare as equal.
        Return Me.AddDate.CompareTo(iOther.AddDate)
    End Function

End Class
