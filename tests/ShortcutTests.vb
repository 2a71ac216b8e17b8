''' <summary>The header fields, target and strings of a .lnk file, read back as [MS-SHLLINK] lays them out.</summary>
Class LinkFile
    ''' <summary>
    ''' HotKey is read as a UInt16 and widened to Integer, so the modifier byte never becomes a sign
    ''' bit.
    ''' </summary>
    Public ReadOnly Flags, IconIndex, ShowCommand, HotKey As Integer
    Public ReadOnly Target As String
    Public ReadOnly Strings As New List(Of String)

    Sub New(LnkPath As String)
        Dim Bytes As Byte() = IO.File.ReadAllBytes(LnkPath)
        ' The offsets follow the fixed header. HeaderSize (4 bytes) and the GUID (16) put Flags at
        ' &H14. The 32 zero bytes then put IconIndex at &H38, ShowCommand at &H3C and HotKey at
        ' &H40, and 10 reserved bytes end the header at &H4C.
        Flags = BitConverter.ToInt32(Bytes, &H14)
        IconIndex = BitConverter.ToInt32(Bytes, &H38)
        ShowCommand = BitConverter.ToInt32(Bytes, &H3C)
        HotKey = BitConverter.ToUInt16(Bytes, &H40)
        Dim Offset As Integer = &H4C
        If (Flags And &H2) <> 0 Then
            ' The fifth Integer of LinkInfo (byte &H10) is LocalBasePathOffset. The path runs from
            ' there to the first zero byte, decoded with the encoding Save uses.
            Dim PathStart As Integer = Offset + BitConverter.ToInt32(Bytes, Offset + &H10)
            Target = Text.Encoding.Default.GetString(Bytes, PathStart, Array.IndexOf(Bytes, CByte(0), PathStart) - PathStart)
            ' The first Integer of LinkInfo is its total size, so adding it skips to StringData.
            Offset += BitConverter.ToInt32(Bytes, Offset)
        End If
        ' Each string is a UInt16 count of UTF-16 units followed by twice that many bytes. The
        ' last 4 bytes are the terminal zero block.
        Do While Offset < Bytes.Length - 4
            Dim Count As Integer = BitConverter.ToUInt16(Bytes, Offset)
            Strings.Add(Text.Encoding.Unicode.GetString(Bytes, Offset + 2, Count * 2))
            Offset += 2 + Count * 2
        Loop
        ' Both asserts prove the strings end exactly at the terminal block, with no leftover
        ' bytes.
        Assert.Equal(Bytes.Length - 4, Offset)
        Assert.Equal(0, BitConverter.ToInt32(Bytes, Offset))
    End Sub
End Class

Public Class ShortcutTests
    <Fact>
    Sub EditShortcutStoresEveryValueAtItsPlace()
        ' GetTempFileName creates an empty file, which EditShortcut must replace.
        Dim LnkPath As String = IO.Path.GetTempFileName()
        Try
            Using Form As New Form1
                Form.EditShortcut(LnkPath, "C:\Tools\app.exe", "-x", "C:\Tools", "C:\Tools\app.ico", 2, ProcessWindowStyle.Maximized, Keys.D5 Or Keys.Control Or Keys.Shift, "My app")
            End Using
            Dim Link As New LinkFile(LnkPath)
            ' Every string is given, so every string flag is set alongside IsUnicode and
            ' HasLinkInfo.
            Assert.Equal(&H80 Or &H2 Or &H4 Or &H10 Or &H20 Or &H40, Link.Flags)
            Assert.Equal(2, Link.IconIndex)
            ' Save writes 3 for Maximized.
            Assert.Equal(3, Link.ShowCommand)
            ' Shift (&H10000) and Control (&H20000) shifted right by 8 give &H300, with the code
            ' of D5 in the low byte.
            Assert.Equal(&H300 Or Keys.D5, Link.HotKey)
            Assert.Equal("C:\Tools\app.exe", Link.Target)
            ' Save writes the strings in this order: description, working directory, arguments,
            ' icon path.
            Assert.Equal({"My app", "C:\Tools", "-x", "C:\Tools\app.ico"}, Link.Strings)
        Finally
            IO.File.Delete(LnkPath)
        End Try
    End Sub

    <Fact>
    Sub EditShortcutReplacesTheFileAndLeavesOutWhatIsNotGiven()
        Dim LnkPath As String = IO.Path.GetTempFileName()
        Try
            ' 1000 zero bytes are written first, so any old content left behind would break
            ' LinkFile's exact-length asserts.
            IO.File.WriteAllBytes(LnkPath, New Byte(999) {})
            Using Form As New Form1
                Form.EditShortcut(LnkPath, "C:\Tools\app.exe")
            End Using
            Dim Link As New LinkFile(LnkPath)
            Assert.Equal(&H80 Or &H2, Link.Flags)
            Assert.Equal(0, Link.IconIndex)
            ' Without a WindowStyle, Save falls to its Case Else and writes 1.
            Assert.Equal(1, Link.ShowCommand)
            Assert.Equal(0, Link.HotKey)
            Assert.Equal("C:\Tools\app.exe", Link.Target)
            Assert.Empty(Link.Strings)
        Finally
            IO.File.Delete(LnkPath)
        End Try
    End Sub
End Class
