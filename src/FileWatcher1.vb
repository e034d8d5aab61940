Imports System.IO

'お気に入りファイルの変更（他のLorroToや手での編集）を監視し、フォームのお気に入りを読み直す
Public Class FileWatcher1

    ''' <summary>
    ''' The watcher exists from the first startWatcher call until the watched form closes; Nothing
    ''' afterwards marks it as finished.
    ''' </summary>
    Private watcher As FileSystemWatcher
    ''' <summary>
    ''' Only the form passed on the first startWatcher call is kept; later calls do not replace it.
    ''' </summary>
    Private form1 As Form

    Public Sub startWatcher(iForm As Form)
        ' Setup runs once per instance; repeated calls only switch events back on, including after
        ' stopWatcher.
        If watcher Is Nothing Then
            Dim tPath As String = Common1.getFavoritePath()
            ' The filter is the file name itself, so only the favourites file in Documents raises
            ' events.
            watcher = New FileSystemWatcher(Path.GetDirectoryName(tPath), Path.GetFileName(tPath))
            ' FileName covers creation, deletion and renaming, while LastWrite and Size catch
            ' in-place rewrites. A single save can raise several events, and each one reloads in
            ' full.
            watcher.NotifyFilter = NotifyFilters.FileName Or NotifyFilters.LastWrite Or NotifyFilters.Size
            '読み直しはフォームのスレッドで行う
            watcher.SynchronizingObject = iForm
            AddHandler watcher.Changed, AddressOf watcher_Changed
            AddHandler watcher.Created, AddressOf watcher_Changed
            AddHandler watcher.Deleted, AddressOf watcher_Changed
            ' RenamedEventArgs derives from FileSystemEventArgs, so VB's relaxed delegate
            ' conversion lets one handler serve all four events.
            AddHandler watcher.Renamed, AddressOf watcher_Changed
            'フォームが閉じたら監視も終わる
            AddHandler iForm.FormClosed, AddressOf form1_FormClosed
            form1 = iForm
        End If
        watcher.EnableRaisingEvents = True
    End Sub

    ''' <summary>
    ''' Pausing keeps the watcher and its handlers, so a later startWatcher resumes without setting
    ''' them up again.
    ''' </summary>
    Public Sub stopWatcher()
        If watcher IsNot Nothing Then
            watcher.EnableRaisingEvents = False
        End If
    End Sub

    Private Sub watcher_Changed(sender As Object, e As FileSystemEventArgs)
        '閉じたフォームに届いた通知は無視する
        If watcher Is Nothing Then
            Exit Sub
        End If
        If TypeOf form1 Is F010 Then
            Dim tForm As F010 = CType(form1, F010)
            ' The favourites have to be reloaded before autocomplete is rebuilt, because the ""
            ' path below builds the suggestions from TxPath1's current items.
            tForm.loadFavorite()
            setAutoComplete(tForm.TxPath1, "")
        ElseIf TypeOf form1 Is F020_FaboriteManager Then
            '未保存の変更がある時は読み直さない
            If Not CType(form1, F020_FaboriteManager).dirty Then
                CType(form1, F020_FaboriteManager).loadFaborite()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Detaching the handler, disposing the watcher and then setting it to Nothing makes any late
    ''' notification exit at the check in watcher_Changed.
    ''' </summary>
    Private Sub form1_FormClosed(sender As Object, e As FormClosedEventArgs)
        RemoveHandler form1.FormClosed, AddressOf form1_FormClosed
        watcher.Dispose()
        watcher = Nothing
    End Sub

End Class
