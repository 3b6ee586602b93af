Imports System.Diagnostics
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Namespace NORMENIA.Link
Public Class AppShortcut

    ''' <summary>
    ''' Writes the shortcut file folder\name.lnk (Shell Link binary format: a 76-byte header, a
    ''' LinkInfo block holding the local target path, then the optional strings) and returns its
    ''' full path. The folder is created when it is missing, and an existing shortcut of the same
    ''' name is replaced. Empty strings are left out of the file.
    ''' </summary>
    Public Shared Function AddLnkShortcut(ByVal name As String, ByVal targetPath As String, ByVal arguments As String,
                                          ByVal workingDirectory As String, ByVal description As String, ByVal iconLocation As String,
                                          ByVal iconIndex As Integer, ByVal windowStyle As ProcessWindowStyle,
                                          ByVal folder As String, ByVal hotkey As String) As String
        Dim linkPath As String = Path.Combine(folder, name & ".lnk")
        Directory.CreateDirectory(folder)

        ' LinkFlags: HasLinkInfo and IsUnicode always, one flag per string present.
        Dim flags As Integer = &H2 Or &H80
        If description <> "" Then flags = flags Or &H4
        If workingDirectory <> "" Then flags = flags Or &H10
        If arguments <> "" Then flags = flags Or &H20
        If iconLocation <> "" Then flags = flags Or &H40

        ' Attributes, times and size come from the target when it exists, zero otherwise.
        Dim attributes As Integer = 0
        Dim created As Long = 0, accessed As Long = 0, written As Long = 0
        Dim size As UInteger = 0
        If File.Exists(targetPath) Then
            Dim fi As New FileInfo(targetPath)
            attributes = CInt(fi.Attributes)
            created = fi.CreationTimeUtc.ToFileTimeUtc()
            accessed = fi.LastAccessTimeUtc.ToFileTimeUtc()
            written = fi.LastWriteTimeUtc.ToFileTimeUtc()
            size = CUInt(fi.Length And &HFFFFFFFFL)
        ElseIf Directory.Exists(targetPath) Then
            attributes = CInt(FileAttributes.Directory)
        End If

        ' ShowCommand: SW_SHOWNORMAL 1, SW_SHOWMAXIMIZED 3, SW_SHOWMINNOACTIVE 7.
        Dim showCommand As Integer = 1
        If windowStyle = ProcessWindowStyle.Maximized Then showCommand = 3
        If windowStyle = ProcessWindowStyle.Minimized Then showCommand = 7

        Using ms As New MemoryStream, w As New BinaryWriter(ms)
            w.Write(&H4C)
            w.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray())
            w.Write(flags)
            w.Write(attributes)
            w.Write(created)
            w.Write(accessed)
            w.Write(written)
            w.Write(size)
            w.Write(iconIndex)
            w.Write(showCommand)
            w.Write(HotkeyValue(hotkey))
            w.Write(CShort(0))
            w.Write(0)
            w.Write(0)

            w.Write(LinkInfo(targetPath))

            For Each s As String In New String() {description, workingDirectory, arguments, iconLocation}
                If s <> "" Then
                    w.Write(CUShort(s.Length))
                    w.Write(Encoding.Unicode.GetBytes(s))
                End If
            Next
            ' Terminal block: an ExtraData section of size 0.
            w.Write(0)
            w.Flush()
            File.WriteAllBytes(linkPath, ms.ToArray())
        End Using

        Return linkPath
    End Function

    ''' <summary>
    ''' LinkInfo with VolumeIDAndLocalBasePath: the header (0x24 bytes, so the Unicode offsets are
    ''' present), the VolumeID (drive type, no serial, empty label), then the base path in ANSI
    ''' and in Unicode, each followed by an empty path suffix.
    ''' </summary>
    Private Shared Function LinkInfo(ByVal targetPath As String) As Byte()
        Dim driveType As Integer = 0
        Try
            driveType = CInt(New DriveInfo(Path.GetPathRoot(targetPath)).DriveType)
        Catch ex As Exception
        End Try

        Dim volumeId As Byte() = New Byte(16) {}
        BitConverter.GetBytes(17).CopyTo(volumeId, 0)
        BitConverter.GetBytes(driveType).CopyTo(volumeId, 4)
        BitConverter.GetBytes(&H10).CopyTo(volumeId, 12)

        Dim ansiPath As Byte() = Encoding.Default.GetBytes(targetPath & ChrW(0))
        Dim unicodePath As Byte() = Encoding.Unicode.GetBytes(targetPath & ChrW(0))

        Dim headerSize As Integer = &H24
        Dim volumeIdOffset As Integer = headerSize
        Dim localBasePathOffset As Integer = volumeIdOffset + volumeId.Length
        Dim suffixOffset As Integer = localBasePathOffset + ansiPath.Length
        Dim localBasePathUnicodeOffset As Integer = suffixOffset + 1
        Dim suffixUnicodeOffset As Integer = localBasePathUnicodeOffset + unicodePath.Length
        Dim totalSize As Integer = suffixUnicodeOffset + 2

        Using ms As New MemoryStream, w As New BinaryWriter(ms)
            w.Write(totalSize)
            w.Write(headerSize)
            w.Write(1)
            w.Write(volumeIdOffset)
            w.Write(localBasePathOffset)
            w.Write(0)
            w.Write(suffixOffset)
            w.Write(localBasePathUnicodeOffset)
            w.Write(suffixUnicodeOffset)
            w.Write(volumeId)
            w.Write(ansiPath)
            w.Write(CByte(0))
            w.Write(unicodePath)
            w.Write(CShort(0))
            w.Flush()
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' HotKeyFlags: the virtual key in the low byte, Shift 1, Ctrl 2 and Alt 4 in the high byte.
    ''' A text such as "Ctrl+Alt+N" is read by KeysConverter; an empty text gives no hotkey.
    ''' </summary>
    Private Shared Function HotkeyValue(ByVal hotkey As String) As Short
        If hotkey = "" Then Return 0
        Dim k As Keys = CType(New KeysConverter().ConvertFromInvariantString(hotkey), Keys)
        Dim modifiers As Integer = 0
        If (k And Keys.Shift) = Keys.Shift Then modifiers = modifiers Or 1
        If (k And Keys.Control) = Keys.Control Then modifiers = modifiers Or 2
        If (k And Keys.Alt) = Keys.Alt Then modifiers = modifiers Or 4
        Return CShort((modifiers << 8) Or (k And Keys.KeyCode And &HFF))
    End Function

End Class
End Namespace
