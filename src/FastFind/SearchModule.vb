Imports System.IO
Imports System.Text.RegularExpressions

Namespace Global.FastFind

    ''' <summary>
    ''' The order of these members matches the order of the txTarget items that F010Tests asserts:
    ''' both kinds, files only, folders only.
    ''' </summary>
    Public Enum SearchTarget
        FilesAndDirectories
        Files
        Directories
    End Enum

    ''' <summary>
    ''' Wildcard mode hands the keyword to the file system enumeration as its pattern. Regex mode
    ''' enumerates everything and filters names with a Regex.
    ''' </summary>
    Public Enum KeywordMode
        Wildcard
        Regex
    End Enum

    '検索結果1件
    Public Class SearchResultItem
        Public Property FullName As String
        Public Property Name As String
        ''' <summary>
        ''' Example: "a.txt" gives ".txt", and a file without an extension gives "".
        ''' </summary>
        Public Property Extension As String     '"."を含む。フォルダは空
        Public Property LastWriteTime As Date
        Public Property IsDirectory As Boolean
    End Class

    Public Module SearchModule

        '画面のスレッドの外で検索する。列挙中のエラーは呼び出し元へ返す
        Public Function SearchFileSystemAsync(iRootPath As String, iKeyword As String, iTarget As SearchTarget, iKeywordMode As KeywordMode, iRecursive As Boolean) As Task(Of List(Of SearchResultItem))
            ' The work runs on the thread pool. Exceptions thrown during the search, such as
            ' ArgumentException from a malformed regex or DirectoryNotFoundException for a missing
            ' root, are stored in the returned Task and rethrown where it is awaited.
            Return Task.Run(Function() searchFileSystem(iRootPath, iKeyword, iTarget, iKeywordMode, iRecursive))
        End Function

        '初回の検索を速くするため、プログラムのフォルダで列挙と照合を一度動かしておく
        Public Function InitializeFastFindAsync() As Task
            ' ".*" matches every name, and the search is not recursive, so only the program's own
            ' folder is listed once. The returned Task lets the caller await or ignore this
            ' warm-up.
            Return SearchFileSystemAsync(AppDomain.CurrentDomain.BaseDirectory, ".*", SearchTarget.FilesAndDirectories, KeywordMode.Regex, False)
        End Function

        Private Function searchFileSystem(iRootPath As String, iKeyword As String, iTarget As SearchTarget, iKeywordMode As KeywordMode, iRecursive As Boolean) As List(Of SearchResultItem)
            ' F010.GetFilesSafe / GetDirectoriesSafe と同じ規則（リパースポイントは列挙も再帰もしない）
            Dim tOptions As New EnumerationOptions() With {
                .IgnoreInaccessible = True,
                .RecurseSubdirectories = iRecursive,
                .AttributesToSkip = FileAttributes.ReparsePoint
            }
            'ワイルドカードはキーワードを列挙のパターンにする（空は全件）
            Dim tPattern As String = "*"
            ' In Regex mode the pattern stays "*" so that every entry reaches the regex filter. An
            ' empty regex matches every name.
            Dim tRegex As Regex = Nothing
            If iKeywordMode = KeywordMode.Regex Then
                ' The regex is unanchored and case-sensitive by default. For example, "^[ab]\."
                ' accepts "a.txt" and "b.log" but rejects "c.txt" and "sub".
                tRegex = New Regex(iKeyword)
            ElseIf iKeyword <> "" Then
                tPattern = iKeyword
            End If

            Dim aResult As New List(Of SearchResultItem)
            ' Enumeration is lazy and in file system order. IgnoreInaccessible skips folders that
            ' cannot be read, and the ReparsePoint skip keeps linked folders out of both the
            ' results and the recursion.
            For Each tInfo As FileSystemInfo In New DirectoryInfo(iRootPath).EnumerateFileSystemInfos(tPattern, tOptions)
                Dim tIsDirectory As Boolean = TypeOf tInfo Is DirectoryInfo
                If tIsDirectory AndAlso iTarget = SearchTarget.Files Then Continue For
                If Not tIsDirectory AndAlso iTarget = SearchTarget.Directories Then Continue For
                ' The regex is tested against the entry's name only, never against its full path.
                If tRegex IsNot Nothing AndAlso Not tRegex.IsMatch(tInfo.Name) Then Continue For
                aResult.Add(New SearchResultItem With {
                    .FullName = tInfo.FullName,
                    .Name = tInfo.Name,
                    .Extension = If(tIsDirectory, "", tInfo.Extension),
                    .LastWriteTime = tInfo.LastWriteTime,
                    .IsDirectory = tIsDirectory
                })
            Next
            ' The list holds folders and files mixed in enumeration order; any grouping or sorting
            ' is left to the caller.
            Return aResult
        End Function

    End Module

End Namespace
