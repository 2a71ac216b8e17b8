''' <summary>
''' A Windows shell link (.lnk). Save writes the file's bytes as [MS-SHLLINK] lays them out, so it
''' needs no COM and the file is the same on every system.
''' </summary>
Public Class ShellShortcut
    Private ReadOnly LnkPath As String
    Public Property Arguments As String
    Public Property Path As String
    Public Property WorkingDirectory As String
    Public Property IconPath As String
    Public Property IconIndex As Integer
    Public Property WindowStyle As ProcessWindowStyle
    Public Property Hotkey As Keys
    Public Property Description As String

    Public Sub New(LnkPath As String)
        Me.LnkPath = LnkPath
    End Sub

    ''' <summary>
    ''' Writes the link at LnkPath, replacing any file there. Path goes into the LinkInfo; each
    ''' string that isn't empty is stored with its flag set.
    ''' </summary>
    Public Sub Save()
        ' In StringData order: NAME_STRING, WORKING_DIR, COMMAND_LINE_ARGUMENTS, ICON_LOCATION.
        Dim Strings As String() = {Description, WorkingDirectory, Arguments, IconPath}
        Dim StringFlags As Integer() = {&H4, &H10, &H20, &H40}
        Dim Flags As Integer = &H80 ' IsUnicode
        If Not String.IsNullOrEmpty(Path) Then Flags = Flags Or &H2 ' HasLinkInfo
        For i = 0 To Strings.Length - 1
            If Not String.IsNullOrEmpty(Strings(i)) Then Flags = Flags Or StringFlags(i)
        Next

        Using Writer As New IO.BinaryWriter(IO.File.Create(LnkPath))
            Writer.Write(&H4C)
            Writer.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray)
            Writer.Write(Flags)
            ' FileAttributes, the three times and FileSize stay 0.
            Writer.Write(New Byte(4 + 8 * 3 + 4 - 1) {})
            Writer.Write(IconIndex)
            Select Case WindowStyle
                Case ProcessWindowStyle.Maximized
                    Writer.Write(3)
                Case ProcessWindowStyle.Minimized
                    Writer.Write(7)
                Case Else
                    Writer.Write(1)
            End Select
            ' The key code in the low byte, Shift/Control/Alt (bits 16 to 18 of Keys) in the high one.
            Writer.Write(CShort((Hotkey And &HFF) Or (Hotkey And Keys.Modifiers) >> 8))
            Writer.Write(New Byte(9) {})

            If (Flags And &H2) <> 0 Then
                ' LinkInfo: header, VolumeID at 0x1C (0x11 bytes), LocalBasePath at 0x2D, then
                ' the empty CommonPathSuffix.
                Dim PathBytes As Byte() = Text.Encoding.Default.GetBytes(Path)
                Dim SuffixOffset As Integer = &H2D + PathBytes.Length + 1
                For Each Value In {SuffixOffset + 1, &H1C, 1, &H1C, &H2D, 0, SuffixOffset, &H11, 3, 0, &H10}
                    Writer.Write(Value)
                Next
                Writer.Write(CByte(0))
                Writer.Write(PathBytes)
                Writer.Write(CShort(0))
            End If

            For Each Value In Strings
                If Not String.IsNullOrEmpty(Value) Then
                    Writer.Write(CShort(Value.Length))
                    Writer.Write(Text.Encoding.Unicode.GetBytes(Value))
                End If
            Next
            Writer.Write(0)
        End Using
    End Sub
End Class
