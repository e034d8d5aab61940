Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

' Stand-in for Windows Script Host's WScript.Shell (a COM object of Windows, absent under Mono).
' CreateObject("WScript.Shell") finds this class by its ProgId. Only what LorroTo calls:
' CreateShortcut(path).TargetPath, read from the .lnk file's Shell Link binary format.
<ProgId("WScript.Shell")>
Public Class WshShell

    Public Function CreateShortcut(iPath As String) As WshShortcut
        Return New WshShortcut(iPath)
    End Function

End Class

Public Class WshShortcut

    Public ReadOnly Property TargetPath As String = ""

    Public Sub New(iPath As String)
        Dim tData As Byte() = File.ReadAllBytes(iPath)
        'ShellLinkHeader: HeaderSize (&H4C), LinkCLSID, LinkFlags
        Dim tFlags As Integer = BitConverter.ToInt32(tData, &H14)
        Dim tPos As Integer = BitConverter.ToInt32(tData, 0)
        If (tFlags And 1) <> 0 Then
            'HasLinkTargetIDList: IDListSize and the list
            tPos += 2 + BitConverter.ToUInt16(tData, tPos)
        End If
        If (tFlags And 2) = 0 Then
            Exit Sub
        End If
        'LinkInfo: size, header size, flags, then the offsets from its start
        Dim tHeaderSize As Integer = BitConverter.ToInt32(tData, tPos + 4)
        Dim tInfoFlags As Integer = BitConverter.ToInt32(tData, tPos + 8)
        If (tInfoFlags And 1) = 0 Then
            'VolumeIDAndLocalBasePath is not set: a network target only
            Exit Sub
        End If
        If tHeaderSize >= &H24 Then
            'LocalBasePathOffsetUnicode and CommonPathSuffixOffsetUnicode
            _TargetPath = readString(tData, tPos + BitConverter.ToInt32(tData, tPos + &H1C), True) &
                          readString(tData, tPos + BitConverter.ToInt32(tData, tPos + &H20), True)
        Else
            'LocalBasePathOffset and CommonPathSuffixOffset
            _TargetPath = readString(tData, tPos + BitConverter.ToInt32(tData, tPos + &H10), False) &
                          readString(tData, tPos + BitConverter.ToInt32(tData, tPos + &H18), False)
        End If
    End Sub

    'NULで終わる文字列（UTF-16か、システムの既定のコードページ）
    Private Shared Function readString(iData As Byte(), iStart As Integer, iUnicode As Boolean) As String
        Dim tEnd As Integer = iStart
        If iUnicode Then
            While BitConverter.ToUInt16(iData, tEnd) <> 0
                tEnd += 2
            End While
            Return Encoding.Unicode.GetString(iData, iStart, tEnd - iStart)
        End If
        While iData(tEnd) <> 0
            tEnd += 1
        End While
        Return Encoding.Default.GetString(iData, iStart, tEnd - iStart)
    End Function

End Class
