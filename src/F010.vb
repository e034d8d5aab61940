' Main search window. It takes a start folder, a keyword matched either as a wildcard or as a
' regular expression, and a target kind, and passes them to SearchModule.SearchFileSystemAsync. It
' then fills ListView1 with the folders and files returned, grouped and counted when both kinds
' are requested. Settings, column widths and option bits go to an ini file through
' getIniData/setIniData on load and close. Keyword history is kept per matching method in two
' separate log files, and favourite folders live in a tab-separated UTF-8 file that fills the
' TxPath1 drop-down, with each write wrapped in fw1.stopWatcher/startWatcher calls. When the list
' already holds more than 30,000 rows, a new search saves state and relaunches the program with a
' marker argument that makes the new instance search at once.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

Public Class F010

    Private fw1 As New FileWatcher1()
    ''' <summary>
    ''' Image 0 is the folder icon and image 1 the default file icon, both added in F010_Load; the
    ''' list is also passed to Common1.getIconIndex during a search.
    ''' </summary>
    Private imageList1 As New ImageList
    ''' <summary>
    ''' Both groups are reused across searches; their headers are rewritten with counts after each
    ''' search that targets files and folders.
    ''' </summary>
    Private group1 As New ListViewGroup("Folder", HorizontalAlignment.Left)
    Private group2 As New ListViewGroup("File", HorizontalAlignment.Left)
    ''' <summary>
    ''' Per-column sort toggle: 0 means the next click on that column passes True to
    ''' ListViewItemComparer, 1 means it passes False. Five slots cover the four columns.
    ''' </summary>
    Private column_no(4) As Integer
    ''' <summary>
    ''' Column clicked last; starting at -1 makes the first click on any column reset that column's
    ''' toggle.
    ''' </summary>
    Private old_column_no As Integer = -1

    ''' <summary>
    ''' Set just before Application.Exit in the restart path, so F010_Closing does not save a second
    ''' time.
    ''' </summary>
    Private nosaveFlg As Boolean = False

    'キーワードの歴保管用
    Private keywordLog1 As New List(Of String)
    ''' <summary>
    ''' Number of history entries shown in the drop-down; keywordLog1 itself can hold more.
    ''' </summary>
    Private keywordLog_Max As Integer = 10

    ''' <summary>
    ''' lParam is marshalled as an Integer array, so a column order list can be passed straight to
    ''' the list view's native window.
    ''' </summary>
    <DllImport("user32", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function SendMessage(
        ByVal hWnd As IntPtr, ByVal msg As Integer,
        ByVal wParam As Integer, ByVal lParam() As Integer) As Integer
    End Function
    Private Const LVM_SETCOLUMNORDERARRAY As Integer = &H1000 + 58

    ''' <summary>
    ''' Order matters here: the image list is filled before it is attached to the list view, the
    ''' match mode is set before its keyword history is loaded, iniLoad then overwrites the
    ''' defaults, and focus is set only after the auto-complete sources are assigned.
    ''' </summary>
    Private Sub F010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = Icon.ExtractAssociatedIcon(System.Diagnostics.Process.GetCurrentProcess.MainModule.FileName)
        Me.Text = "山田式ファイル検索器"
        ' The designer size becomes the lower bound before WinPos restores the saved bounds.
        MyBase.MinimumSize = Me.Size

        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        Me.AllowDrop = True         'ドラックアンドドロップを許可

        ' Pressing Enter on the form runs the search.
        Me.AcceptButton = BtSearch

        ' Called without Await, so Load carries on while it runs.
        SearchModule.InitializeFastFindAsync()

        'ここからListViewの初期化
        'アイコンイメージの登録
        Dim tExtractIconExHelper As ExtractIconExHelper = New ExtractIconExHelper("%SystemRoot%\System32\shell32.dll", 3)
        With imageList1
            .Images.Add(tExtractIconExHelper.LargeIcon.ToBitmap())          'デフォルトのフォルダアイコン
            .Images.Add(System.Drawing.SystemIcons.WinLogo.ToBitmap())      'デフォルトのテキストアイコン
            ' Indexes 0 and 1 are the fixed defaults that BtSearch_Click relies on for folder rows
            ' and for failed icon lookups.
            DEFAULT_IMAGE_COUNT = 2
        End With

        '横長表示モード、グリッドありに設定
        With ListView1

            .ContextMenuStrip = ContextMenuStrip1
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True

            'ListViewのカラムの表示設定
            .Columns.Add("パス", 100, HorizontalAlignment.Left)
            .Columns.Add("ファイル名", 200, HorizontalAlignment.Left)
            .Columns.Add("拡張子", 70, HorizontalAlignment.Left)
            .Columns.Add("更新日", 200, HorizontalAlignment.Left)

            .ShowItemToolTips = True

            'カラムヘッダの表示順の設定
            Dim tColumnOrder() As Integer = {1, 2, 3, 0}
            ' The display order becomes file name, extension, date, path, while column index 0
            ' still holds the path. Each item's Text is therefore the full path used by open, copy
            ' and delete.
            SendMessage(.Handle, LVM_SETCOLUMNORDERARRAY, tColumnOrder.Length, tColumnOrder)
            ListView1.Refresh()

            'アイコンイメージリストの登録
            .SmallImageList = imageList1

            .MultiSelect = False    'マルチセレクトのサポート
        End With

        'ワイルドカード検索をデフォルトにする。
        chMatchingMethod1.Checked = True

        'ドロップダウンリストに対象フォルダをセット
        With txTarget
            ' Index order matters: 0, 1 and 2 map to files and folders, files only, and folders
            ' only in BtSearch_Click, and the index is stored as Target in the ini file.
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Clear()
            .Items.Add("ファイルとフォルダを検索")
            .Items.Add("ファイルを検索")
            .Items.Add("フォルダを検索")
        End With

        'ステータスバーの初期化
        Label1.Text = ""

        '右クリックメニューの初期化
        RemoveToolStripMenuItem.Visible = False

        'お気に入りのロード
        Call loadFavorite()

        'キーワードの履歴の読み込み
        Call loadKeywordLog()

        'パスのオートコンプリート設定
        Call setAutoComplete(TxPath1, "")

        'キーワードのオートコンプリート設定
        If chMatchingMethod1.Checked Then
            Call setAutoComplete(TxKeyword, getKeywordLogPath(1))
        Else
            Call setAutoComplete(TxKeyword, getKeywordLogPath(2))
        End If

        '★☆マウスオーバー時の説明表示
        Call addToolTip()

        'Formの項目を初期化
        Call iniLoad()

        'ウィンドウポジションの復元
        WinPos.loadWinPos(Me)


        '＊＊＊＊＊＊　オートコンプリートの設定をしてからフォーカスを設定する。　＊＊＊＊＊
        'カーソルを設定しないと検索キーワードの初期値に前回の値が表示されないことがある
        TxKeyword.Select()

        '↓「これ不要かな」↓を設定するとテキスト初期表示時に末尾にカーソルが設定される。
        '↓「これ不要かな」↓を設定しないと検索キーワードのテキストが内容が表示しない。
        TxKeyword.SelectionLength = 0

        TxPath1.Select()
        TxPath1.SelectionLength = 0
        TxKeyword.Select()
        '＊＊＊＊＊＊　オートコンプリートの設定をしてからフォーカスを設定する。　＊＊＊＊＊

        'ファイルダイアログフォルダ変化の監視スタート
        fw1.startWatcher(Me)

        ' The restart path in BtSearch_Click passes this marker; the new instance runs the search
        ' as soon as it is loaded, using the path and keyword that iniLoad restored.
        If Environment.GetCommandLineArgs().Contains("<>restart<>") Then
            BtSearch.PerformClick()
        End If
    End Sub

    Public Sub addToolTip()
        ToolTip1.IsBalloon = True
        '表示遅延時間を1500ミリ秒にします
        ToolTip1.InitialDelay = 1500
        '再表示遅延時間を500ミリ秒にします
        ToolTip1.ReshowDelay = 500
        '表示時間を2000ミリ秒にします
        ToolTip1.AutoPopDelay = 2000
        'フォーカスが無い時はツールチップを表示しません
        ToolTip1.ShowAlways = False

        'お気に入りボタンのツールチップ表示を設定します
        ToolTip1.SetToolTip(btFavoriteAdd, "お気に入りに追加")
    End Sub

    'Formの初期設定
    Private Sub iniLoad()
        '初期化処理

        Dim i As Integer = 0
        Dim width As Integer

        ' Path defaults to the desktop folder and the keyword to empty when the ini file has no
        ' entry.
        TxPath1.Text = getIniData(getIniPath, "F010", "Path1", Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        TxKeyword.Text = getIniData(getIniPath, "F010", "Keyword", "")

        ' Defaults are chosen by column index, so widths 500, 500, 70 and 183 apply to path, file
        ' name, extension and date unless the ini holds a stored width under the same index.
        For Each key As ColumnHeader In Me.ListView1.Columns
            Select Case i
                Case 0
                    width = 500
                Case 1
                    width = 500
                Case 2
                    width = 70
                Case 3
                    width = 183
            End Select
            key.Width = getIniData(getIniPath, "ListView", i.ToString, width.ToString)
            i += 1
        Next

        ' Falls back to index 0, which searches files and folders.
        txTarget.SelectedIndex = getIniData(getIniPath, "F010", "Target", 0)

        Dim tOptions As Long = getIniData(getIniPath, "F010", "Options1", 0.ToString)

        ' Options1 is a bit set: bit 1 for all subdirectories, bit 4 for regex matching.
        ChAllDirectories.Checked = (tOptions And 1) = 1
        chMatchingMethod2.Checked = (tOptions And 4) = 4

    End Sub

    ''' <summary>
    ''' Skipped when nosaveFlg is set, because the restart path has already saved everything before
    ''' exiting.
    ''' </summary>
    Private Sub F010_Closing(sender As Object, e As CancelEventArgs) Handles Me.FormClosing
        If nosaveFlg Then
            Exit Sub
        End If
        Try
            Call iniSave()
            Call saveKeywordLog()
            ' The form is returned to the normal state first, so its Location and Size describe
            ' the normal window when WinPos.saveWinPos runs.
            If Me.WindowState <> FormWindowState.Normal Then
                Me.WindowState = FormWindowState.Normal
            End If

            'ウィンドウ座標の保存をこの関数の最後に配置する
            WinPos.saveWinPos(Me)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Counterpart of iniLoad, using the same sections, the same column index scheme and the same
    ''' option bits.
    ''' </summary>
    Private Sub iniSave()

        Dim i As Integer = 0

        setIniData(getIniPath, "F010", "Path1", TxPath1.Text)
        setIniData(getIniPath, "F010", "Keyword", TxKeyword.Text)

        Dim tColumn As ColumnHeader
        For Each tColumn In Me.ListView1.Columns
            setIniData(getIniPath, "Listview", i.ToString, tColumn.Width.ToString)
            i += 1
        Next

        setIniData(getIniPath, "F010", "Target", txTarget.SelectedIndex)

        ' Example: with subdirectories and regex both checked, 1 Or 4 gives 5; with regex alone
        ' the value is 4.
        Dim flg As Long = 0

        If ChAllDirectories.Checked Then
            flg = flg Or 1
        End If
        If chMatchingMethod2.Checked Then
            flg = flg Or 4
        End If

        setIniData(getIniPath, "F010", "options1", flg.ToString)

    End Sub

    ''' <summary>
    ''' When switching to wildcard mode, the history in memory belongs to regex mode, so it is saved
    ''' under log 2 before log 1 is loaded. An empty drop-down skips the save and leaves the regex
    ''' log file as it was.
    ''' </summary>
    Private Sub chMatchingMethod1_CheckedChanged(sender As Object, e As EventArgs) Handles chMatchingMethod1.CheckedChanged
        If chMatchingMethod1.Checked Then
            If TxKeyword.Items.Count > 0 Then
                Call saveKeywordLog(2)
            End If
            Call loadKeywordLog()
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of the handler above: the wildcard history is written to log 1 before the regex
    ''' log is loaded.
    ''' </summary>
    Private Sub chMatchingMethod2_CheckedChanged(sender As Object, e As EventArgs) Handles chMatchingMethod2.CheckedChanged
        If chMatchingMethod2.Checked Then
            If TxKeyword.Items.Count > 0 Then
                Call saveKeywordLog(1)
            End If
            Call loadKeywordLog()
        End If
    End Sub

    ''' <summary>
    ''' Opens the folder picker at the folder typed in TxPath1. The path returned by
    ''' Common1.getValidlDir is forced to end in exactly one backslash.
    ''' </summary>
    Private Sub BtODD_Click(sender As Object, e As EventArgs) Handles BtODD.Click

        Dim tPath As String = TxPath1.Text.Trim

        If tPath.Length > 0 Then
            ' Empty text stays empty, so no lone backslash is passed on.
            If Microsoft.VisualBasic.Right(tPath, 1) <> "\" Then
                tPath = tPath & "\"
            End If
        End If

        'FolderBrowserDialog1　他のコンポーネントのプロパティを変更した関係で、フォルダ指定のFolderBrowserDialogに方式を変更
        Using FolderSelectDialog1 As New FolderBrowserDialog

            'フォルダを選択するダイアログを表示する
            FolderSelectDialog1.RootFolder = Environment.SpecialFolder.Desktop
            'パスは　TxPath1から取得
            FolderSelectDialog1.SelectedPath = Common1.getValidlDir(tPath, "").TrimEnd("\"c) & "\"


            If FolderSelectDialog1.ShowDialog(Me) = DialogResult.OK Then '戻り値がOKならテキストボックスに選択したフォルダのフルパスを表示する。
                TxPath1.Text = FolderSelectDialog1.SelectedPath
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Enumeration is lazy and skips reparse points such as junctions and symbolic links, so linked
    ''' trees are not walked again or in a loop. IgnoreInaccessible makes unreadable folders be
    ''' passed over instead of ending the walk. The catch turns a failure of the initial call into
    ''' an empty sequence.
    ''' </summary>
    Private Function GetFilesSafe(ByVal rootPath As String, ByVal recursive As Boolean) As IEnumerable(Of String)
        Dim options = New EnumerationOptions() With {
            .IgnoreInaccessible = True,
            .RecurseSubdirectories = recursive,
            .AttributesToSkip = IO.FileAttributes.ReparsePoint
    }
        Try
            Return IO.Directory.EnumerateFiles(rootPath, "*", options)
        Catch
            Return Enumerable.Empty(Of String)()
        End Try
    End Function
    ''' <summary>
    ''' Same options and fallback as GetFilesSafe, but returns folders.
    ''' </summary>
    Public Function GetDirectoriesSafe(ByVal rootPath As String, ByVal recursive As Boolean) As IEnumerable(Of String)
        Dim options = New EnumerationOptions() With {
            .IgnoreInaccessible = True,
            .RecurseSubdirectories = recursive,
            .AttributesToSkip = IO.FileAttributes.ReparsePoint
    }
        Try
            Return IO.Directory.EnumerateDirectories(rootPath, "*", options)
        Catch ex As Exception
            Return Enumerable.Empty(Of String)()
        End Try
    End Function
    ''' <summary>
    ''' Locks the inputs during a search, so another click cannot start a second search while the
    ''' first is awaited. ListView1 is not disabled here.
    ''' </summary>
    Private Sub setEnabled(iEnabled As Boolean)
        TxPath1.Enabled = iEnabled
        TxKeyword.Enabled = iEnabled
        BtODD.Enabled = iEnabled
        BtSearch.Enabled = iEnabled
        ChAllDirectories.Enabled = iEnabled
        txTarget.Enabled = iEnabled
        gbMatchingMethod.Enabled = iEnabled
    End Sub

    'エクスプローラーで開く
    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim tListViewItem As ListViewItem = ListView1.SelectedItems(0)
        ' Item Text is the full path. A folder opens in Explorer, and a file opens its folder with
        ' the file selected through /select. A path that no longer exists does nothing here,
        ' unlike the double-click handler.
        If IO.Directory.Exists(tListViewItem.Text) Then
            '' フォルダーが選択されている
            Process.Start("explorer.exe", """" & tListViewItem.Text & """")
        ElseIf IO.File.Exists(tListViewItem.Text) Then
            '' ファイルが選択されている
            Process.Start("explorer.exe", "/select,""" & tListViewItem.Text & """")
        End If

    End Sub

    'ListView(パス又はファイル名)へのダブルクリック処理
    Private Sub ListView1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListView1.MouseDoubleClick
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim tListViewItem As ListViewItem = ListView1.SelectedItems(0)

        ' Same branching as the Open menu, with a message when the path is gone.
        If IO.Directory.Exists(tListViewItem.Text) Then
            '' フォルダーが選択されている
            Process.Start("EXPLORER.EXE", """" & tListViewItem.Text & """")
        ElseIf IO.File.Exists(tListViewItem.Text) Then
            '' ファイルが選択されている
            Process.Start("EXPLORER.EXE", "/select,""" & tListViewItem.Text & """")
        Else
            MsgBox("対象のファイル(またはフォルダ)が存在しません。" & vbLf & "削除かリネームが行われているようです。", MsgBoxStyle.Information)
        End If


    End Sub

    Private Sub F010_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter    'ドラッグアンドドロップの際処理される。
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'ドラッグされているデータが、ファイルかどうか調べる。
            e.Effect = DragDropEffects.Copy
        Else
            'ファイル以外の場合、受け付けない。
            e.Effect = DragDropEffects.None
        End If
    End Sub
    ''' <summary>
    ''' Only the first dropped folder is used, because it ends the loop. A dropped file contributes
    ''' its parent folder, but the loop goes on and a later file or folder replaces it. Example:
    ''' dropping C:\x\a.txt then C:\y sets C:\y; dropping C:\x\a.txt then C:\z\b.txt sets C:\z.
    ''' </summary>
    Private Sub F010_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop    'ドラッグアンドドロップの際処理される。

        'リストをドラッグされている場合に処理される部分。
        Dim cols As String() = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        Dim file_name As String
        For Each file_name In cols

            ' A shortcut whose attributes equal Archive alone is replaced by what GetSubstance
            ' returns, before the folder or file test runs.
            If IO.File.Exists(file_name) AndAlso System.IO.Path.GetExtension(file_name).ToUpper = ".LNK" AndAlso GetAttr(file_name) = FileAttribute.Archive Then
                file_name = GetSubstance(file_name)
            End If

            If IO.Directory.Exists(file_name) Then
                'ドロップされたものがフォルダー
                Timer1.Tag = file_name
                Timer1.Interval = 100
                Timer1.Enabled = True
                Exit For

            ElseIf IO.File.Exists(file_name) Then
                'ドロップされたものはファイル
                Timer1.Tag = System.IO.Path.GetDirectoryName(file_name)
                Timer1.Interval = 100
                Timer1.Enabled = True
            End If
        Next

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Disabled first, so the timer acts only once per drop.
        Timer1.Enabled = False
        TxPath1.Text = Timer1.Tag.ToString
    End Sub

    ''' <summary>
    ''' A click on a different column resets that column's flag, so it always starts with True;
    ''' repeated clicks on the same column alternate. After a search, column 0 is already set to 1,
    ''' so the first click on the path column gives False.
    ''' </summary>
    Private Sub ListView1_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' ListViewItemSorterプロパティにIComparerインターフェイスの
        ' 実装クラスのインスタンスを設定する
        If e.Column <> old_column_no Then
            Me.column_no(e.Column) = 0
        End If
        Me.old_column_no = e.Column

        If Me.column_no(e.Column) = 0 Then
            '降順にソート
            Me.ListView1.ListViewItemSorter = New ListViewItemComparer(e.Column, True)
            column_no(e.Column) = 1
        Else
            '昇順にソート
            Me.ListView1.ListViewItemSorter = New ListViewItemComparer(e.Column, False)
            column_no(e.Column) = 0
        End If
    End Sub

    ''' <summary>
    ''' Keeps the star button in step with whatever is typed or selected.
    ''' </summary>
    Private Sub TxPath1_TextChanged(sender As Object, e As EventArgs) Handles TxPath1.TextChanged
        Call FavoriteCheck()
    End Sub
    Private Sub TxPath1_Leave(sender As Object, e As EventArgs) Handles TxPath1.Leave
        ' フォーカスが外れた時のイベント（LostFocusは非推奨のためLeaveを使う）
        TxPath1.SelectionLength = 0

    End Sub

    Private Sub TxKeyword_Leave(sender As Object, e As EventArgs) Handles TxKeyword.Leave
        TxKeyword.SelectionLength = 0

    End Sub

    'お気に入りの追加　と　削除
    Private Sub btFavoriteAdd_Click(sender As Object, e As EventArgs) Handles btFavoriteAdd.Click

        ' Same normalisation as FavoriteCheck, so the lookup below agrees with the indicator
        ' shown: " C:\work\ " becomes "C:\work".
        TxPath1.Text = Trim(TxPath1.Text)
        TxPath1.Text = TxPath1.Text.TrimEnd("\"c)    '末尾にパス区切りがある場合は削除
        TxPath1.Text = Trim(TxPath1.Text)

        ' Works as a toggle. A path already in the list is removed without an existence check,
        ' while a new path must exist as a folder.
        If TxPath1.Items.IndexOf(TxPath1.Text) < 0 Then
            If Not IO.Directory.Exists(TxPath1.Text) Then
                MsgBox("パスに指定したフォルダが存在しません。", MsgBoxStyle.Critical)
                Exit Sub
            End If
            '登録されていない場合
            Call addFavorite(TxPath1.Text)
        Else
            '登録されている場合
            Call removeFavorite(TxPath1.Text)
        End If

        Call FavoriteCheck()

        Call setAutoComplete(TxPath1, "")

    End Sub

    ''' <summary>
    ''' Rewrites the whole favourite file: any line whose path equals iPath1 is dropped, the new
    ''' entry is appended, and each line is written back as path, tab, date. Dropping the old line
    ''' first keeps one line per path and gives a re-added path a new Favorite entry. loadFavorite
    ''' then rebuilds the drop-down.
    ''' </summary>
    Private Sub addFavorite(iPath1 As String)

        ' ファイルパスの指定
        Dim filePath As String = Common1.getFavoritePath

        '★\My Documents\LorroTo_Favorite.dat読み込み部
        ' 読み込み時のエンコードを指定 
        Dim encoding As Encoding = Encoding.UTF8

        'お気に入りデータリスト
        Dim aFavoriteList As New List(Of Favorite)

        If IO.File.Exists(filePath) Then
            ' Each line is expected to hold a path and a date separated by one tab.
            Dim lines As String() = File.ReadAllLines(filePath, encoding)

            For Each line1 As String In lines
                '1行をタブ区切りで分割し、リストに追加 
                Dim tStr() = line1.Split(vbTab)

                'お気に入りデータリストへの追加
                If tStr(0) <> iPath1 Then
                    aFavoriteList.Add(New Favorite(tStr(0), tStr(1)))
                End If
            Next
        End If

        '★\My Documents\LorroTo_Favorite.dat書き込み部

        aFavoriteList.Add(New Favorite(iPath1))

        '処理中にフォルダ変化の監視にかかるのを防ぐため一時停止
        fw1.stopWatcher()

        ' StreamWriterクラスのインスタンスを作成 
        Using sw As New StreamWriter(filePath, False, encoding)

            ' List(Of Favorite)の各行をファイルに書き込む 
            For Each tFav As Favorite In aFavoriteList
                sw.WriteLine(String.Join(vbTab, tFav.Path, tFav.AddDate.ToString("yyyy/MM/dd HH:mm:ss")))
            Next

        ' StreamWriterを閉じる　これを行わないと、最後のWriteLineメソッドで書き込んだデータがファイルに書き込まれません。 
        End Using

        '処理中にフォルダ変化の監視にかかるのを防ぐため一時停止解除
        fw1.startWatcher(Me)

        ' Reloads, so TxPath1 shows the list in the order Favorite sorting gives.
        Call loadFavorite()
    End Sub

    'Favorite.datからTxPath1にロード
    Public Sub loadFavorite()

        ' ファイルパスの指定
        Dim filePath As String = Common1.getFavoritePath

        '★\My Documents\LorroTo_Favorite.dat読み込み部
        ' 読み込み時のエンコードを指定 
        Dim encoding As Encoding = Encoding.UTF8

        'お気に入りデータリスト
        Dim aFavoriteList As New List(Of Favorite)

        ' Items are cleared first, so a missing file leaves an empty list rather than stale
        ' entries; FavoriteCheck still runs to reset the star.
        TxPath1.Items.Clear()

        If Not File.Exists(filePath) Then
            '次回のためにFavoriteCheck()だけは実行
            Call FavoriteCheck()
            Exit Sub
        End If

        Dim lines As String() = File.ReadAllLines(filePath, encoding)

        For Each line1 As String In lines
            '1行をタブ区切りで分割し、リストに追加 
            Dim tStr() = line1.Split(vbTab)

            'お気に入りデータリストへの追加
            aFavoriteList.Add(New Favorite(tStr(0), tStr(1)))

        Next

        'データを日付(古いものから新しいものへ)でソートする。
        aFavoriteList.Sort()

        'TxPath1へ追加
        With TxPath1
            ' Only the path goes into the drop-down; the date is used only for sorting.
            For Each tFav As Favorite In aFavoriteList
                .Items.Add(tFav.Path)
            Next
        End With

        Call FavoriteCheck()

    End Sub

    ''' <summary>
    ''' Same read, filter and write cycle as addFavorite but without the append. The drop-down is
    ''' then edited in place, and Text is set back to the removed path so the box still shows it.
    ''' </summary>
    Private Sub removeFavorite(iPath1 As String)

        ' ファイルパスの指定
        Dim filePath As String = Common1.getFavoritePath

        '★\My Documents\LorroTo_Favorite.dat読み込み部
        ' 読み込み時のエンコードを指定 
        Dim encoding As Encoding = Encoding.UTF8

        'お気に入りデータリスト
        Dim aFavoriteList As New List(Of Favorite)

        If File.Exists(filePath) Then
            Dim lines As String() = File.ReadAllLines(filePath, encoding)

            For Each line1 As String In lines
                '1行をタブ区切りで分割し、リストに追加 
                Dim tStr() = line1.Split(vbTab)

                'お気に入りデータリストへの追加
                If tStr(0) <> iPath1 Then
                    aFavoriteList.Add(New Favorite(tStr(0), tStr(1)))
                End If
            Next
        End If

        '★\My Documents\LorroTo_Favorite.dat書き込み部

        '処理中にフォルダ変化の監視にかかるのを防ぐため一時停止
        fw1.stopWatcher()

        ' StreamWriterクラスのインスタンスを作成 
        Using sw As StreamWriter = New StreamWriter(filePath, False, encoding)

            ' List(Of Favorite)の各行をファイルに書き込む 
            For Each tFav As Favorite In aFavoriteList
                sw.WriteLine(String.Join(vbTab, tFav.Path, tFav.AddDate.ToString("yyyy/MM/dd HH:mm:ss")))
            Next

        ' StreamWriterを閉じる　これを行わないと、最後のWriteLineメソッドで書き込んだデータがファイルに書き込まれません。 
        End Using


        '処理中にフォルダ変化の監視にかかるのを防ぐため一時停止解除
        fw1.startWatcher(Me)

        'ComboBox1から対象パスを削除
        TxPath1.Items.Remove(iPath1)
        '削除したパスをテキストに再表示
        TxPath1.Text = iPath1

    End Sub

    ''' <summary>
    ''' Trims spaces, then trailing backslashes, then spaces again, and looks the result up in
    ''' TxPath1.Items by exact match. A hit shows a blue filled star with the remove tip; otherwise
    ''' a hollow star appears in BtODD's colour.
    ''' </summary>
    Public Sub FavoriteCheck()
        Dim tPath As String = Trim(TxPath1.Text)
        tPath = tPath.TrimEnd("\"c)     '末尾にパス区切りがある場合は削除
        tPath = Trim(tPath)
        If TxPath1.Items.IndexOf(tPath) < 0 Then
            '登録されていない場合
            btFavoriteAdd.ForeColor = BtODD.ForeColor
            ToolTip1.SetToolTip(btFavoriteAdd, "お気に入りに追加")
            btFavoriteAdd.Text = "☆"
        Else
            '登録されている場合
            btFavoriteAdd.ForeColor = ColorTranslator.FromHtml("#4C98D1")
            ToolTip1.SetToolTip(btFavoriteAdd, "お気に入りから削除")
            btFavoriteAdd.Text = "★"
        End If

    End Sub

    'キーワードの保存ログは最新から10個と仮定。10個より多い場合は古いものから削除する。
    Private Sub addkeywordLog(iKeyword As String)

        ' Moves iKeyword to the front and drops its older copies: history b, a, c plus keyword a
        ' gives a, b, c. The full list is kept in keywordLog1, but only the first keywordLog_Max
        ' entries go into the drop-down. An empty keyword changes nothing.
        Dim aKeywordLog As New List(Of String)

        If iKeyword.Length = 0 Then
            Exit Sub
        Else
            aKeywordLog.Clear()
            aKeywordLog.Add(iKeyword)

            For Each aStr As String In keywordLog1
                If aStr <> iKeyword Then
                    aKeywordLog.Add(aStr)
                End If
            Next
            keywordLog1 = aKeywordLog

            TxKeyword.Items.Clear()
            For colNo As Integer = 0 To keywordLog1.Count - 1
                If colNo >= keywordLog_Max Then
                    Exit For
                End If
                TxKeyword.Items.Add(keywordLog1(colNo))
            Next
        End If

    End Sub
    ''' <summary>
    ''' -1 selects the log of the mode currently checked; the change handlers instead pass the mode
    ''' being left. The old file is deleted first, so an empty history leaves no file and the next
    ''' loadKeywordLog shows nothing.
    ''' </summary>
    Private Sub saveKeywordLog(Optional iMatchingMethodIndex As Integer = -1)

        Dim aFilePath As String

        If iMatchingMethodIndex = -1 Then
            If chMatchingMethod1.Checked Then
                aFilePath = Common1.getKeywordLogPath(1)
            Else
                aFilePath = Common1.getKeywordLogPath(2)
            End If
        Else
            aFilePath = Common1.getKeywordLogPath(iMatchingMethodIndex)
        End If

        If File.Exists(aFilePath) Then
            '古いログファイルの削除
            File.Delete(aFilePath)
        End If

        If keywordLog1.Count = 0 Then
            Exit Sub

        End If

        ' StreamWriterクラスのインスタンスを作成 
        Dim sw As New StreamWriter(aFilePath, False, System.Text.Encoding.UTF8)

        ' List(Of String)の各行をファイルに書き込む 
        For colNo As Integer = 0 To keywordLog1.Count - 1
            ' At most 99 entries are written, indexes 0 to 98.
            If colNo >= 99 Then
                Exit For
            End If
            sw.WriteLine(keywordLog1(colNo))
        Next

        ' StreamWriterを閉じる　これを行わないと、最後のWriteLineメソッドで書き込んだデータがファイルに書き込まれません。 
        sw.Close()

    End Sub

    ''' <summary>
    ''' Chooses log 1 when wildcard matching is checked and log 2 otherwise, then replaces both the
    ''' history in memory and the drop-down. The whole file is kept in keywordLog1, so a later save
    ''' writes back up to 99 entries even though only 10 are shown.
    ''' </summary>
    Private Sub loadKeywordLog()
        '前回保存したキーワードの履歴のロード

        Dim aFilePath As String

        If chMatchingMethod1.Checked Then
            aFilePath = Common1.getKeywordLogPath(1)
        Else
            aFilePath = Common1.getKeywordLogPath(2)
        End If

        TxKeyword.Items.Clear()
        keywordLog1.Clear()

        If File.Exists(aFilePath) Then

            keywordLog1.AddRange(File.ReadAllLines(aFilePath, Encoding.UTF8))

            For colNo As Integer = 0 To keywordLog1.Count - 1
                If colNo >= keywordLog_Max Then
                    Exit For
                Else
                    TxKeyword.Items.Add(keywordLog1(colNo))
                End If
            Next
        End If

    End Sub

    'ContextMenuStrip1

    Private Sub ToolStripFaboriteManager_Click(sender As Object, e As EventArgs) Handles ToolStripFaboriteManager.Click
        ' The favourite manager runs modally with the file watch paused and dropping disabled.
        ' Once it closes, the favourites and path auto-complete are reloaded, so TxPath1 reflects
        ' the favourite file as the dialog left it.
        Dim frmNewPos As New F020_FaboriteManager

        '処理中にフォルダ変化の監視にかかるのを防ぐため一時停止
        fw1.stopWatcher()

        frmNewPos.ShowInTaskbar = False
        frmNewPos.StartPosition = FormStartPosition.CenterScreen

        Me.AllowDrop = False         'ドラックアンドドロップを禁止

        frmNewPos.ShowDialog(Me)

        Me.AllowDrop = True       'ドラックアンドドロップを可能


        frmNewPos.Dispose()

        'TxPath1再読み込み
        Call loadFavorite()

        Call setAutoComplete(TxPath1, "")

        '処理中にフォルダ変化の監視にかかるのを防ぐため一時停止解除
        fw1.startWatcher(Me)
    End Sub

    Private Sub QuitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        ' Dropping is turned off while the modal dialog is open and turned back on afterwards.
        Dim frmNewPos As New F990_About
        frmNewPos.ShowInTaskbar = False
        frmNewPos.StartPosition = FormStartPosition.CenterScreen

        Me.AllowDrop = False         'ドラックアンドドロップを禁止
        frmNewPos.ShowDialog(Me)
        Me.AllowDrop = True       'ドラックアンドドロップを可能

        frmNewPos.Dispose()


    End Sub

    ''' <summary>
    ''' Item actions are enabled only when a row is selected.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStrip1.Opening

        If ListView1.SelectedItems.Count = 0 Then
            OpenToolStripMenuItem.Enabled = False
            RemoveToolStripMenuItem.Enabled = False
            CopyAsPathToolStripMenuItem.Enabled = False
        Else
            OpenToolStripMenuItem.Enabled = True
            RemoveToolStripMenuItem.Enabled = True
            CopyAsPathToolStripMenuItem.Enabled = True
        End If

    End Sub

    Private Sub CopyAsPathToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyAsPathToolStripMenuItem.Click
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        ' The path is wrapped in double quotes, so spaces in it do not split it when pasted.
        Clipboard.SetText("""" & ListView1.SelectedItems(0).Text & """")
    End Sub

    Private Sub RemoveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveToolStripMenuItem.Click
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim tPath1 As String = ListView1.SelectedItems(0).Text
        ' Only the file name appears in the prompt; Cancel ends the handler here.
        If MsgBox(IO.Path.GetFileName(tPath1) & "を削除します。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
            Exit Sub
        End If
        If IO.Directory.Exists(tPath1) Then
            '' フォルダーが選択されている
            Try
                ' The folder is moved to the recycle bin with the shell's dialogs; with
                ' UICancelOption.DoNothing, a cancel in those dialogs raises no exception. A
                ' folder deletion reruns the search to refresh the list.
                My.Computer.FileSystem.DeleteDirectory(tPath1, FileIO.UIOption.AllDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.DoNothing)
                BtSearch.PerformClick()
            Catch ex As Exception
                Console.WriteLine("エラーが発生しました: " & ex.Message)
            End Try
        ElseIf IO.File.Exists(tPath1) Then
            '' ファイルが選択されている
            Try
                ' Same recycle-bin deletion, applied to a file.
                My.Computer.FileSystem.DeleteFile(tPath1, FileIO.UIOption.AllDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.DoNothing)
            Catch ex As Exception
                Console.WriteLine("エラーが発生しました: " & ex.Message)
            End Try
        End If

    End Sub

    Private Sub HelpToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem1.Click

        Dim readmeFile As String = getReadmePath()
        ' README.txt が存在する場合のみ実行
        If File.Exists(readmeFile) Then
            Try
                ' ファイルを関連付けられたアプリケーション（通常は既定のメモ帳など）で開く
                Dim psi As New ProcessStartInfo(readmeFile) With {
            .UseShellExecute = True  ' Windowsの関連付けで開く
            }
                ' UseShellExecute opens the text file with its associated program; without it, the
                ' path would be started as an executable.
                Process.Start(psi)
            Catch ex As Exception
                MsgBox("ヘルプファイルのオープンに失敗しました。", MsgBoxStyle.Exclamation)
            End Try
        Else
            MsgBox("ヘルプファイルがありません。", MsgBoxStyle.Exclamation)
        End If

    End Sub
    Private Sub ToolStripMenuKeywordClear_Click(sender As Object, e As EventArgs) Handles ToolStripMenuKeywordClear.Click
        If MsgBox("検索キーワードの歴をクリアします。" & vbLf & "(クリアした歴は復元できません。)", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
            Exit Sub
        End If

        ' Clears the history in memory only. The log file for the current mode is rewritten, or
        ' deleted when empty, the next time saveKeywordLog runs.
        TxKeyword.Items.Clear()
        keywordLog1.Clear()

    End Sub

    ''' <summary>
    ''' Validates the inputs, disables the form and awaits SearchModule.SearchFileSystemAsync. It
    ''' then builds every ListViewItem in a list, adds them with one AddRange inside
    ''' BeginUpdate/EndUpdate, sorts by path, shows the counts and records the keyword. Any exit
    ''' after setEnabled(False) must re-enable the form, as the error path does.
    ''' </summary>
    Private Async Sub BtSearch_Click(sender As Object, e As EventArgs) Handles BtSearch.Click

        '検索処理
        If Me.ListView1.Items.Count > 30000 Then
            ' With more than 30,000 rows already shown, the search is not run here. Settings,
            ' history and window position are saved as in F010_Closing, a new instance is started
            ' with the restart marker, and this one exits.
            Try
                Call iniSave()
                Call saveKeywordLog()
                If Me.WindowState <> FormWindowState.Normal Then
                    Me.WindowState = FormWindowState.Normal
                End If

                'ウィンドウ座標の保存をこの関数の最後に配置する
                WinPos.saveWinPos(Me)

            Catch ex As Exception

            End Try
            Process.Start(Application.ExecutablePath, "<>restart<>")
            ' Set after the new process starts and before Exit, so the closing handler does not
            ' save again.
            nosaveFlg = True
            Application.Exit()
            Exit Sub

        End If

        ' Trailing backslashes are stripped, so the path is in the same form as favourites and the
        ' saved Path1 value.
        TxPath1.Text = Trim(TxPath1.Text).TrimEnd("\"c)     '末尾にパス区切りがある場合は削除
        TxPath1.Text = Trim(TxPath1.Text)

        Dim tKeyword As String = TxKeyword.Text
        ' An empty regex keyword becomes .* so that every name matches; an empty wildcard keyword
        ' is passed on as it is.
        If tKeyword.Length = 0 AndAlso chMatchingMethod2.Checked Then
            tKeyword = ".*"
        End If

        If IO.Directory.Exists(TxPath1.Text) = False Then
            MsgBox("パスに指定したフォルダが存在しません。", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If chMatchingMethod2.Checked Then
            Try
                ' The Regex is built only to test the pattern; an invalid pattern stops here and
                ' shows the parser's message.
                Dim dmy As New Regex(tKeyword)
            Catch exc As ArgumentException
                MsgBox("正規表現の指定に誤りがあります。" & vbLf & exc.Message, MsgBoxStyle.Critical)
                Exit Sub
            End Try

        End If

        Dim tTarget As SearchTarget
        ' Drop-down index 1 means files, 2 means folders, and anything else means both.
        Select Case Me.txTarget.SelectedIndex
            Case 1
                tTarget = SearchTarget.Files
            Case 2
                tTarget = SearchTarget.Directories
            Case Else
                tTarget = SearchTarget.FilesAndDirectories
        End Select

        Dim tKeywordMode As KeywordMode
        If chMatchingMethod1.Checked Then
            tKeywordMode = KeywordMode.Wildcard
        Else
            tKeywordMode = KeywordMode.Regex
        End If


        Label1.Text = ""
        Me.setEnabled(False)
        Cursor.Current = Cursors.WaitCursor

        ' BeginUpdate is matched by EndUpdate on both the error path and the normal path.
        Me.ListView1.BeginUpdate()
        Me.ListView1.Items.Clear()
        Me.ListView1.Groups.Clear()

        ' Groups are used only when both kinds are searched.
        Dim bAdd_Group As Boolean = Me.txTarget.SelectedIndex = 0
        If bAdd_Group Then
            Me.ListView1.Groups.Add(Me.group1)
            Me.ListView1.Groups.Add(Me.group2)
        End If

        Dim results As List(Of SearchResultItem) = Nothing
        Try
            ' Any exception from the search restores the form and leaves the list cleared and
            ' empty.
            results = Await SearchModule.SearchFileSystemAsync(Me.TxPath1.Text, tKeyword, tTarget, tKeywordMode, Me.ChAllDirectories.Checked)
        Catch ex As Exception
            MsgBox("エラーのため、処理を中止します。" & vbLf & ex.Message, MsgBoxStyle.Critical)
            Me.setEnabled(True)

            Cursor.Current = Cursors.Default
            Me.ListView1.EndUpdate()
            TxKeyword.Select()
            Exit Sub
        End Try

        'List(Of ListViewItem)の作成
        Dim tListViewItemList As New List(Of ListViewItem)

        ' カウンタ
        Dim folderCount As Integer = 0
        Dim fileCount As Integer = 0

        ' アイコン/拡張子キャッシュ（必要に応じて ToLower 等）
        Dim iconIndexCache As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)

        ' .exe / .dll / .ico / .cpl / .scr の場合はキャッシュキーに FullPath を使うなどの工夫
        Dim perFileExt As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {".exe", ".dll", ".ico", ".cpl", ".scr"}


        ' Icon lookups are cached per extension, so 500 .txt files cost one getIconIndex call. The
        ' extensions in perFileExt are keyed by full path instead, so each such file gets its own
        ' lookup.
        For Each resultItem As SearchResultItem In results

            Dim lastWriteStr As String = resultItem.LastWriteTime.ToString("yyyy/MM/dd HH:mm:ss")

            If resultItem.IsDirectory Then
                ' Folders use image 0 and leave the extension column empty.
                Dim lvi As New ListViewItem(resultItem.FullName, 0)  ' フォルダアイコンは image index 0
                lvi.ToolTipText = resultItem.FullName
                lvi.SubItems.Add(resultItem.Name)
                lvi.SubItems.Add("")
                lvi.SubItems.Add(lastWriteStr)
                If bAdd_Group Then
                    lvi.Group = Me.group1
                End If

                tListViewItemList.Add(lvi)
                folderCount += 1
                Continue For
            End If

            Dim ext = resultItem.Extension ' 拡張子（"." を含む想定）
            Dim cacheKey As String

            If perFileExt.Contains(ext) Then
                cacheKey = resultItem.FullName.ToLowerInvariant()  ' 個別アイコンキーは FullName をキーにする
            Else
                cacheKey = ext
            End If

            Dim iconIndex As Integer = 0
            If iconIndexCache.ContainsKey(cacheKey) Then
                iconIndex = iconIndexCache(cacheKey)
            Else
                Try
                    iconIndex = Common1.getIconIndex(resultItem.FullName, Me.imageList1)
                Catch
                    ' Index 1 is the default file image added in F010_Load. The failure is cached
                    ' as well, so that key is not retried during this search.
                    iconIndex = 1
                End Try
                iconIndexCache(cacheKey) = iconIndex
            End If

            Dim fitem As New ListViewItem(resultItem.FullName, iconIndex)
            fitem.ToolTipText = resultItem.FullName
            fitem.SubItems.Add(resultItem.Name)
            ' The extension is shown without its dot: .txt becomes txt.
            fitem.SubItems.Add(ext.TrimStart("."c))
            fitem.SubItems.Add(lastWriteStr)
            If bAdd_Group Then
                fitem.Group = Me.group2
            End If

            tListViewItemList.Add(fitem)

            fileCount += 1

        Next

        ' A single AddRange adds the whole result in one batch instead of one Add per item.
        Me.ListView1.Items.AddRange(tListViewItemList.ToArray)

        If bAdd_Group Then
            ' Counts use thousands separators: 12345 shows as 12,345.
            Me.group1.Header = "Folder (" & folderCount.ToString("#,##0") & ")"
            Me.group2.Header = "File (" & fileCount.ToString("#,##0") & ")"
        End If

        Me.ListView1.EndUpdate()

        ' カラムソート
        Me.ListView1.ListViewItemSorter = New ListViewItemComparer(0, True)
        Me.ListView1.Sort()

        ' Records the sort just applied, so the next click on the path column flips it, as
        ' ListView1_ColumnClick expects.
        Me.old_column_no = 0
        Me.column_no(0) = 1

#If NET Then
        ' CollapsedState exists only on .NET 5 and later, hence the conditional block; the groups
        ' are forced open after each search.
        For i As Integer = 0 To Me.ListView1.Groups.Count - 1
            Me.ListView1.Groups(i).CollapsedState = ListViewGroupCollapsedState.Expanded
        Next
#End If

        ' ヒット件数表示
        Select Case Me.txTarget.SelectedIndex
            Case 1
                Me.Label1.Text = fileCount.ToString("#,##0") & "個のファイルがヒット"
            Case 2
                Me.Label1.Text = folderCount.ToString("#,##0") & "個のフォルダがヒット"
            Case Else
                Me.Label1.Text = folderCount.ToString("#,##0") & "個のフォルダがヒット、" & fileCount.ToString("#,##0") & "個のファイルがヒット"
        End Select

        ' Logs the text as typed, not the .* substitute, so an empty regex search adds nothing to
        ' the history.
        Me.addkeywordLog(TxKeyword.Text)
        Call setAutoComplete(TxKeyword, "")

        Me.setEnabled(True)

        Cursor.Current = Cursors.Default
        ' Same focus sequence as the end of F010_Load, leaving the keyword box focused with
        ' nothing selected.
        TxKeyword.Select()
        TxKeyword.SelectionLength = 0
        TxPath1.Select()
        TxPath1.SelectionLength = 0
        TxKeyword.Select()

    End Sub
End Class
