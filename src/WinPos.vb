'ウィンドウ位置の保存と復元（INIのフォーム名のセクション）
Public Module WinPos

    Public Sub loadWinPos(iForm As Form)
        With iForm
            '保存されていない項目はデザイナの値のまま
            If getIniData(getIniPath, .Name, "Left", "") <> "" Then
                .StartPosition = FormStartPosition.Manual
            End If
            ' The control's current value serves as the default, so missing keys leave it
            ' unchanged. A value that is not a number makes CInt throw.
            .Left = CInt(getIniData(getIniPath, .Name, "Left", .Left.ToString))
            .Top = CInt(getIniData(getIniPath, .Name, "Top", .Top.ToString))
            ' A stored width below the minimum is raised to it. Example: a stored 100 with a
            ' MinimumSize.Width of 300 gives 300.
            .Width = Math.Max(CInt(getIniData(getIniPath, .Name, "Width", .Width.ToString)), .MinimumSize.Width)
            .Height = Math.Max(CInt(getIniData(getIniPath, .Name, "Height", .Height.ToString)), .MinimumSize.Height)
        End With
    End Sub

    Public Sub saveWinPos(iForm As Form)
        With iForm
            ' The section is the form's Name, which is why the tests read "Left" from section
            ' "F010".
            setIniData(getIniPath, .Name, "Left", .Left.ToString)
            setIniData(getIniPath, .Name, "Top", .Top.ToString)
            setIniData(getIniPath, .Name, "Width", .Width.ToString)
            setIniData(getIniPath, .Name, "Height", .Height.ToString)
        End With
    End Sub

End Module
