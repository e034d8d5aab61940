Imports System.IO
Imports System.Text

'共通処理
Public Module Common1

    'ListViewのイメージリストの先頭にある固定イメージの数（F010_Loadで設定）
    Public DEFAULT_IMAGE_COUNT As Integer

    '★\My Documents\LorroTo_Favorite.dat
    Public Function getFavoritePath() As String
        ' The favourites file sits in the user's Documents folder under a fixed name. FileWatcher1
        ' watches exactly this path, so changing the name here also changes which file the watcher
        ' reacts to.
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "LorroTo_Favorite.dat")
    End Function

    'キーワードの歴のファイル（1:ワイルドカード、2:正規表現）
    Public Function getKeywordLogPath(iIndex As Integer) As String
        ' The index is appended to the name as written, so 1 gives LorroTo_KeywordLog1.dat and 2
        ' gives LorroTo_KeywordLog2.dat. Each matching mode therefore keeps its history in its own
        ' file.
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "LorroTo_KeywordLog" & iIndex & ".dat")
    End Function

    Public Function getReadmePath() As String
        ' Application.StartupPath is the folder of the running executable. The help lookup
        ' therefore depends on where the program is started from.
        Return Path.Combine(Application.StartupPath, "README.txt")
    End Function

    '存在するフォルダを返す。無い時は親フォルダを順にさかのぼり、どれも無い時はiDefault
    Public Function getValidlDir(iPath As String, iDefault As String) As String
        ' Example: for ".../tmp/gone/deeper", the loop checks ".../tmp/gone/deeper", then
        ' ".../tmp/gone", then returns ".../tmp" once it exists. An empty or Nothing iPath skips
        ' the loop and returns iDefault at once.
        Dim tPath As String = iPath
        While Not String.IsNullOrEmpty(tPath)
            If Directory.Exists(tPath) Then
                Return tPath
            End If
            ' Trailing "\" is trimmed before taking the parent, so "C:\a\b\" steps to "C:\a" and
            ' not to "C:\a\b". At a root, GetDirectoryName gives Nothing or empty, which ends the
            ' loop.
            tPath = Path.GetDirectoryName(tPath.TrimEnd("\"c))
        End While
        Return iDefault
    End Function

    'オートコンプリートの設定。iFilePathが空の時はコンボボックスの項目、それ以外はファイルの各行
    Public Sub setAutoComplete(iComboBox As ComboBox, iFilePath As String)
        Dim tSource As New AutoCompleteStringCollection
        ' In VB, Nothing compares equal to "", so a Nothing path also takes the combo box's items.
        ' A non-empty path to a missing file leaves the source empty but still switches on
        ' autocomplete.
        If iFilePath = "" Then
            For Each tItem As Object In iComboBox.Items
                tSource.Add(tItem.ToString)
            Next
        ElseIf File.Exists(iFilePath) Then
            tSource.AddRange(File.ReadAllLines(iFilePath, Encoding.UTF8))
        End If
        With iComboBox
            .AutoCompleteCustomSource = tSource
            .AutoCompleteMode = AutoCompleteMode.SuggestAppend
            .AutoCompleteSource = AutoCompleteSource.CustomSource
        End With
    End Sub

    'ファイルの関連付けアイコンをイメージリストに追加し、そのインデックスを返す
    Public Function getIconIndex(iPath As String, iImageList As ImageList) As Integer
        ' Every call appends a new image, even for a path already added, and the new image's index
        ' is the last one. Callers must use the returned value instead of caching by path.
        iImageList.Images.Add(Icon.ExtractAssociatedIcon(iPath))
        Return iImageList.Images.Count - 1
    End Function

    'ショートカット(.lnk)のリンク先
    Public Function GetSubstance(iLinkPath As String) As String
        Dim tShell As Object = CreateObject("WScript.Shell")
        ' This call is late-bound through the ProgId "WScript.Shell", so CreateShortcut and
        ' TargetPath are resolved at run time. Any failure to create the object or read the link
        ' surfaces here as an exception.
        Return tShell.CreateShortcut(iLinkPath).TargetPath
    End Function

End Module
