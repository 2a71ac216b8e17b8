' Stand-in for the Windows shell's Shell.Application object, which Form1 creates with
' CreateObject("Shell.Application"), and for the taskbar it pins to. There is no COM here: the
' ProgId lets CreateObject find this class. Only the members Form1 calls are here. A pinned exe
' is the link <file name without extension>.lnk in the pinned folder that PinnedLnkPathOf names.
<Runtime.InteropServices.ProgId("Shell.Application")>
Public Class ShellApplication
    Public Function [NameSpace](Dir As Object) As ShellFolder
        Return New ShellFolder
    End Function
End Class

Public Class ShellFolder
    ''' <summary>Nothing where no such file exists.</summary>
    Public Function ParseName(FilePath As String) As ShellFolderItem
        If Not IO.File.Exists(FilePath) Then Return Nothing
        Return New ShellFolderItem(FilePath)
    End Function
End Class

Public Class ShellFolderItem
    Public ReadOnly Verbs As New List(Of ShellVerb)

    ''' <summary>An exe offers the pin verb, or the unpin verb once it is pinned; other files offer neither.</summary>
    Public Sub New(FilePath As String)
        If Not String.Equals(IO.Path.GetExtension(FilePath), ".exe", StringComparison.OrdinalIgnoreCase) Then Return
        Dim LnkPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft", "Internet Explorer", "Quick Launch", "User Pinned", "TaskBar", IO.Path.GetFileNameWithoutExtension(FilePath) & ".lnk")
        Verbs.Add(New ShellVerb(FilePath, LnkPath, Not IO.File.Exists(LnkPath)))
    End Sub
End Class

Public Class ShellVerb
    ' The strings 5386 and 5387 of the native stand-in's Shell32.dll.
    Public ReadOnly Name As String
    Private ReadOnly FilePath As String
    Private ReadOnly LnkPath As String
    Private ReadOnly IsPin As Boolean

    Public Sub New(FilePath As String, LnkPath As String, IsPin As Boolean)
        Me.FilePath = FilePath
        Me.LnkPath = LnkPath
        Me.IsPin = IsPin
        Name = If(IsPin, "Pin to Tas&kbar", "Unpin from Tas&kbar")
    End Sub

    ''' <summary>Pin writes the pinned link pointing at the file; unpin deletes it.</summary>
    Public Sub DoIt()
        If IsPin Then
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(LnkPath))
            Dim Shortcut As New ShellShortcut(LnkPath)
            Shortcut.Path = FilePath
            Shortcut.Save()
        Else
            IO.File.Delete(LnkPath)
        End If
    End Sub
End Class
