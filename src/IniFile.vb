Imports System.IO
Imports System.Text

'INIファイルの読み書き（kernel32のプロファイル関数は使わない）
'セクション名とキー名は大文字小文字を区別しない
Public Module IniFile

    '設定ファイルはお気に入りファイルと同じMy Documentsに置く
    Public Function getIniPath() As String
        ' Reads and writes of the INI file go through this path, next to the favourites file.
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "LorroTo.ini")
    End Function

    Public Function getIniData(iPath As String, iSection As String, iKey As String, iDefault As String) As String
        If Not File.Exists(iPath) Then
            Return iDefault
        End If
        ' The whole file is read on every call. Example: "Keyword=" returns "" rather than
        ' iDefault, because the key exists.
        Dim aLines As New List(Of String)(File.ReadAllLines(iPath, Encoding.UTF8))
        Dim tEnd As Integer
        Dim tNo As Integer = findKey(aLines, iSection, iKey, tEnd)
        If tNo < 0 Then
            Return iDefault
        End If
        ' The value is everything after the first "=", untrimmed, so "Path1=C:\a=b" yields
        ' "C:\a=b".
        Return aLines(tNo).Substring(aLines(tNo).IndexOf("="c) + 1)
    End Function

    ''' <summary>
    ''' Each call reads, changes and rewrites the whole file and creates it when missing, so saving
    ''' several keys rewrites the file several times.
    ''' </summary>
    Public Sub setIniData(iPath As String, iSection As String, iKey As String, iValue As String)
        Dim aLines As New List(Of String)
        If File.Exists(iPath) Then
            aLines.AddRange(File.ReadAllLines(iPath, Encoding.UTF8))
        End If
        Dim tEnd As Integer
        Dim tNo As Integer = findKey(aLines, iSection, iKey, tEnd)
        ' The key is written with iKey's casing, so an existing "left=" line is replaced by
        ' "Left=".
        Dim tLine As String = iKey & "=" & iValue
        If tNo >= 0 Then
            'キーがある時はその行を置き換える
            aLines(tNo) = tLine
        ElseIf tEnd >= 0 Then
            'セクションはあるがキーが無い時はセクションの末尾に追加
            aLines.Insert(tEnd, tLine)
        Else
            ' A missing section is appended at the end of the file together with its first key.
            aLines.Add("[" & iSection & "]")
            aLines.Add(tLine)
        End If
        File.WriteAllLines(iPath, aLines, Encoding.UTF8)
    End Sub

    'キーの行番号を返す（無い時は-1）。tEndにはセクションの最後の行の次（セクションが無い時は-1）
    Private Function findKey(iLines As List(Of String), iSection As String, iKey As String, ByRef tEnd As Integer) As Integer
        Dim tInSection As Boolean = False
        tEnd = -1
        For tNo As Integer = 0 To iLines.Count - 1
            Dim tLine As String = iLines(tNo).Trim
            ' A header must start with "[" and end with "]" after trimming; its name is compared
            ' trimmed and case-insensitively.
            If tLine.StartsWith("[") AndAlso tLine.EndsWith("]") Then
                tInSection = String.Equals(tLine.Substring(1, tLine.Length - 2).Trim, iSection, StringComparison.OrdinalIgnoreCase)
                If tInSection Then
                    ' Setting tEnd right after the header lets a key added to an empty section go
                    ' directly below it. If a section name appears twice, tEnd follows the later
                    ' one.
                    tEnd = tNo + 1
                End If
            ElseIf tInSection Then
                Dim tPos As Integer = tLine.IndexOf("="c)
                ' Requiring tPos > 0 skips lines that start with "="; among duplicate keys, the
                ' first one in a matching section wins.
                If tPos > 0 AndAlso String.Equals(tLine.Substring(0, tPos).Trim, iKey, StringComparison.OrdinalIgnoreCase) Then
                    Return tNo
                End If
                ' Any non-blank line in the section extends tEnd, even one without "=".
                If tLine.Length > 0 Then
                    tEnd = tNo + 1
                End If
            End If
        Next
        Return -1
    End Function

End Module
