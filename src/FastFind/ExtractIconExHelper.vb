Imports System.Runtime.InteropServices

Namespace Global.FastFind.ExtractIcon

    'shell32のExtractIconExでファイルのアイコンを取り出す
    '取り出せない時（shell32が無いMonoも）はSystemIcons.WinLogo
    Public Class ExtractIconExHelper

        ''' <summary>
        ''' With CharSet.Auto the marshaller chooses the string encoding of the platform's entry
        ''' point. The code treats a positive return together with a non-zero large handle as
        ''' success.
        ''' </summary>
        <DllImport("shell32", CharSet:=CharSet.Auto)>
        Private Shared Function ExtractIconEx(iFileName As String, iIconIndex As Integer, ByRef oLargeIcon As IntPtr, ByRef oSmallIcon As IntPtr, iIcons As Integer) As Integer
        End Function

        ''' <summary>
        ''' Both handles that ExtractIconEx fills are freed through this call once the large icon
        ''' has been copied.
        ''' </summary>
        <DllImport("user32")>
        Private Shared Function DestroyIcon(iIcon As IntPtr) As Boolean
        End Function

        Public ReadOnly Property LargeIcon As Icon

        Public Sub New(iFileName As String, iIconIndex As Integer)
            Dim tLarge As IntPtr = IntPtr.Zero
            Dim tSmall As IntPtr = IntPtr.Zero
            Try
                ' Expanding environment variables lets the file name hold references such as
                ' %SystemRoot%. Only one icon is requested at iIconIndex.
                If ExtractIconEx(Environment.ExpandEnvironmentVariables(iFileName), iIconIndex, tLarge, tSmall, 1) > 0 AndAlso tLarge <> IntPtr.Zero Then
                    ' Icon.FromHandle does not own the handle, so the clone is taken first; it
                    ' stays valid after DestroyIcon frees the native handle below.
                    _LargeIcon = CType(Icon.FromHandle(tLarge).Clone(), Icon)
                End If
                ' The handles are freed whether or not extraction counted as a success, because
                ' the call may fill either one.
                If tLarge <> IntPtr.Zero Then DestroyIcon(tLarge)
                If tSmall <> IntPtr.Zero Then DestroyIcon(tSmall)
            Catch ex As DllNotFoundException
            End Try
            ' After construction, LargeIcon is never Nothing.
            If _LargeIcon Is Nothing Then
                _LargeIcon = SystemIcons.WinLogo
            End If
        End Sub

    End Class

End Namespace
