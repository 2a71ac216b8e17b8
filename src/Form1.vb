' Pins a target to the Windows taskbar and unpins it by running the shell's own context-menu verbs
' through the Shell.Application COM object. The verb text is read from Shell32's string resources,
' so it matches the localized menu item. After pinning, the shortcut the shell drops into the
' user's pinned-taskbar folder is rewritten with the target, arguments, icon and hotkey taken from
' the form. A target that isn't an exe is pinned through a temporary empty exe whose link is then
' retargeted. Failures are written to LastErrMsg and shown by the button handlers, and RefreshIcon
' asks the shell to redraw after a link changes.
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class Form1
    ''' <summary>
    ''' Holds the most recent failure text from the try* methods. It is overwritten on each failure
    ''' and never cleared, so it is only meaningful right after one of those methods returns False.
    ''' </summary>
    Private LastErrMsg As String
    ''' <summary>
    ''' Set by txtHotKey_KeyDown as the key code OR'd with modifier flags, and handed to the pinned
    ''' link as its hotkey; Keys.None until a key is accepted.
    ''' </summary>
    Private CurrentHotKey As Keys = Keys.None
    Private IconPath As String
    Private IconIndex As Integer

    ''' <summary>
    ''' Shell change-notification event codes for SHChangeNotify; only SHCNE_ASSOCCHANGED is used
    ''' here.
    ''' </summary>
    <Flags>
    Public Enum HChangeNotifyEventID As Integer
        SHCNE_ALLEVENTS = &H7FFFFFFF
        SHCNE_ASSOCCHANGED = &H8000000
        SHCNE_ATTRIBUTES = &H800
        SHCNE_CREATE = &H2
        SHCNE_DELETE = &H4
        SHCNE_DRIVEADD = &H100
        SHCNE_DRIVEADDGUI = &H10000
        SHCNE_DRIVEREMOVED = &H80
        SHCNE_EXTENDED_EVENT = &H4000000
        SHCNE_FREESPACE = &H40000
        SHCNE_MEDIAINSERTED = &H20
        SHCNE_MEDIAREMOVED = &H40
        SHCNE_MKDIR = &H8
        SHCNE_NETSHARE = &H200
        SHCNE_NETUNSHARE = &H400
        SHCNE_RENAMEFOLDER = &H20000
        SHCNE_RENAMEITEM = &H1
        SHCNE_RMDIR = &H10
        SHCNE_SERVERDISCONNECT = &H4000
        SHCNE_UPDATEDIR = &H1000
        SHCNE_UPDATEIMAGE = &H8000
    End Enum
    ''' <summary>
    ''' Tells SHChangeNotify how to read dwItem1 and dwItem2; only SHCNF_IDLIST is used, with both
    ''' items null.
    ''' </summary>
    <Flags>
    Public Enum HChangeNotifyFlags As Integer
        SHCNF_DWORD = &H3
        SHCNF_IDLIST = &H0
        SHCNF_PATHA = &H1
        SHCNF_PATHW = &H5
        SHCNF_PRINTERA = &H2
        SHCNF_PRINTERW = &H6
        SHCNF_FLUSH = &H1000
        SHCNF_FLUSHNOWAIT = &H2000
    End Enum
    Declare Auto Sub SHChangeNotify Lib "shell32.dll" (ByVal wEventID As HChangeNotifyEventID, ByVal uFlags As HChangeNotifyFlags, ByVal dwItem1 As IntPtr, ByVal dwItem2 As IntPtr)
    ''' <summary>
    ''' Broadcasts an association change with no items, which prompts Explorer and the taskbar to
    ''' reload icons after a link has been rewritten.
    ''' </summary>
    Public Sub RefreshIcon()
        SHChangeNotify(HChangeNotifyEventID.SHCNE_ASSOCCHANGED, HChangeNotifyFlags.SHCNF_IDLIST, Nothing, Nothing)
    End Sub
    Declare Auto Function LoadString Lib "User32.dll" (ByVal hInstance As IntPtr, ByVal uID As UInt32, ByVal lpBuffer As StringBuilder, ByVal nBufferMax As Int32) As Int32
    Declare Auto Function LoadLibrary Lib "Kernel32.dll" (ByVal lpFileName As String) As IntPtr
    Declare Auto Function FreeLibrary Lib "Kernel32.dll" (ByVal hModule As IntPtr) As Boolean

    Public Enum Shell32VerbID As Integer
        PinToTaskbar = 5386
        UnpinFromTaskbar = 5387
    End Enum
    ''' <summary>
    ''' Loads the string resource with the given ID from Shell32 into Result and returns False after
    ''' showing a message box if either API call fails. The loaded text is compared against verb
    ''' display names in tryDoVerb.
    ''' </summary>
    Private Function tryGetVerbFromShell32(VerbID As Shell32VerbID, ByRef Result As String) As Boolean
        ' Capacity 255, with Capacity + 1 = 256 passed as nBufferMax, so up to 255 characters plus
        ' the terminating null fit.
        Dim SB As New StringBuilder(256 - 1)
        Dim Shell32 As IntPtr = LoadLibrary("Shell32.dll")
        If Shell32 = IntPtr.Zero Then
            MsgBox("Error getting the handle when LoadLibrary (Shell32.dll)")
            Return False
        End If
        If LoadString(Shell32, VerbID, SB, SB.Capacity + 1) = 0 Then
            MsgBox("Error getting the verb when LoadString (Shell32.dll)")
            Return False
        End If
        FreeLibrary(Shell32)
        Result = SB.ToString
        Return True
    End Function
    ''' <summary>
    ''' All members are late-bound COM calls, so errors surface as exceptions. When one is caught,
    ''' the function returns False, the Boolean default, after recording the message.
    ''' </summary>
    Public Function tryDoVerb(FilePath As String, VerbName As String) As Boolean
        Try
            Dim objShell = CreateObject("Shell.Application")
            Dim objFolder = objShell.NameSpace("")
            Dim FileComObject = objFolder.ParseName(FilePath)
            If FileComObject Is Nothing Then
                LastErrMsg = "ParseName returned nothing. FilePath is invaild."
                Return False
            End If

            ' Matches by exact display-name equality and runs only the first match.
            For Each item In FileComObject.Verbs
                If CStr(item.Name) = VerbName Then
                    item.DoIt()
                    Return True
                End If
            Next
            LastErrMsg = "Can't find the specified verb."
            Return False
        Catch ex As Exception
            LastErrMsg = "Unexpected error when tryDoVerb. Debugging message: " & vbCrLf & ex.ToString
        End Try
    End Function
    ''' <summary>
    ''' Same lookup as tryDoVerb but only reports whether a verb with that display name exists. On
    ''' an exception it falls through and returns False.
    ''' </summary>
    Public Function isVerbAvailable(FilePath As String, VerbName As String) As Boolean
        Try
            Dim objShell = CreateObject("Shell.Application")
            Dim objFolder = objShell.NameSpace("")
            Dim FileComObject = objFolder.ParseName(FilePath)
            If FileComObject Is Nothing Then
                LastErrMsg = "ParseName returned nothing. FilePath is invaild."
                Return False
            End If

            For Each item In FileComObject.Verbs
                If CStr(item.Name) = VerbName Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            LastErrMsg = "Unexpected error when isVerbAvailable. Debugging message: " & vbCrLf & ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Every value is written, so any argument left out replaces what the link held. Defaulted
    ''' Integer, enum and Keys parameters are 0, which means IconIndex 0, ProcessWindowStyle.Normal
    ''' and Keys.None.
    ''' </summary>
    Public Sub EditShortcut(LnkPath As String, Target As String, Optional Arguments As String = "", Optional WorkingDir As String = "", Optional IconPath As String = "", Optional IconIndex As Integer = Nothing, Optional WindowStyle As ProcessWindowStyle = Nothing, Optional HotKey As Keys = Nothing, Optional Description As String = "")
        Dim Shortcut As New ShellShortcut(LnkPath)
        With Shortcut
            .Arguments = Arguments
            .Path = Target
            .WorkingDirectory = WorkingDir
            .IconPath = IconPath
            .IconIndex = IconIndex
            .WindowStyle = WindowStyle
            .Hotkey = HotKey
            .Description = Description
        End With
        Shortcut.Save()
    End Sub
    ''' <summary>
    ''' Runs the localized unpin verb directly on ExePath; no link is edited.
    ''' </summary>
    Public Function tryUnpinExeFromTaskbar(ExePath As String) As Boolean
        Dim VerbName As String = ""
        If Not tryGetVerbFromShell32(Shell32VerbID.UnpinFromTaskbar, VerbName) Then Return False
        Return tryDoVerb(ExePath, VerbName)
    End Function
    Public Function tryPinExeToTaskbar(Target As String, Optional Arguments As String = "", Optional WorkingDir As String = "", Optional IconPath As String = "", Optional IconIndex As Integer = Nothing, Optional WindowStyle As ProcessWindowStyle = Nothing, Optional HotKey As Keys = Nothing, Optional Description As String = "") As Boolean
        ' The shell names the pinned link after the exe, so for "C:\x\Sticky Note.exe" the link is
        ' "...\TaskBar\Sticky Note.lnk". The exe is both the item pinned and the new link target.
        Return tryPinAndEdit(Target, IO.Path.GetFileNameWithoutExtension(Target), Target, Arguments, WorkingDir, IconPath, IconIndex, WindowStyle, HotKey, Description)
    End Function
    ''' <summary>
    ''' The shell offers no pin verb for a file that isn't an exe, so an empty placeholder exe with a
    ''' random name is pinned instead and its pinned link is pointed at Target. The placeholder is
    ''' deleted afterwards, whether the pin worked or not.
    ''' </summary>
    Public Function tryPinStuffToTaskbar(Target As String, Optional Arguments As String = "", Optional WorkingDir As String = "", Optional IconPath As String = "", Optional IconIndex As Integer = Nothing, Optional WindowStyle As ProcessWindowStyle = Nothing, Optional HotKey As Keys = Nothing, Optional Description As String = "") As Boolean
        Dim RandomName As String = getRandomName(16)
        Dim Placeholder As String = IO.Path.Combine(IO.Path.GetTempPath, RandomName & ".exe")
        ' File.Create returns an open stream. Closing it at once releases the handle so the shell
        ' can parse the file and Delete in the Finally block can remove it.
        IO.File.Create(Placeholder).Close()
        Try
            Return tryPinAndEdit(Placeholder, RandomName, Target, Arguments, WorkingDir, IconPath, IconIndex, WindowStyle, HotKey, Description)
        Finally
            IO.File.Delete(Placeholder)
        End Try
    End Function
    ''' <summary>
    ''' Runs the localized pin verb on ExePath, then rewrites the link the shell made for it,
    ''' PinnedLnkPathOf(LnkName), to point at Target with the other values. Returns False if a step
    ''' fails.
    ''' </summary>
    Private Function tryPinAndEdit(ExePath As String, LnkName As String, Target As String, Arguments As String, WorkingDir As String, IconPath As String, IconIndex As Integer, WindowStyle As ProcessWindowStyle, HotKey As Keys, Description As String) As Boolean
        Dim VerbName As String = ""
        If Not tryGetVerbFromShell32(Shell32VerbID.PinToTaskbar, VerbName) Then Return False
        If Not tryDoVerb(ExePath, VerbName) Then Return False
        Try
            EditShortcut(PinnedLnkPathOf(LnkName), Target, Arguments, WorkingDir, IconPath, IconIndex, WindowStyle, HotKey, Description)
        Catch ex As Exception
            LastErrMsg = "Unexpected error when EditShortcut. Debugging message: " & vbCrLf & ex.ToString
            Return False
        End Try
        ' Redraws only after the link has been saved, so the taskbar picks up the new icon and
        ' target.
        RefreshIcon()
        Return True
    End Function
    ''' <summary>
    ''' Builds uppercase ASCII letters: 26 * Rnd() lies in [0, 26), so Int(... + 65) gives 65 to 90,
    ''' that is "A" to "Z". A length of 0 or less yields "".
    ''' </summary>
    Public Function getRandomName(NameLength As Integer) As String
        Dim SB As New StringBuilder
        Dim Code As Integer
        Do Until SB.Length >= NameLength
            Code = Int((26 * Rnd()) + 65)
            SB.Append(Chr(Code))
        Loop
        Return SB.ToString
    End Function
    ''' <summary>
    ''' Builds the folder path from the roaming ApplicationData folder plus the fixed TaskBar
    ''' subpath. StuffName is inserted as given.
    ''' </summary>
    Public Function PinnedLnkPathOf(StuffName As String) As String
        Return System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Internet Explorer\Quick Launch\User Pinned\TaskBar\" & StuffName & ".lnk"
    End Function


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        PinTargetToTaskbar()
    End Sub

    ''' <summary>
    ''' Chooses the direct exe route when the textbox path ends in ".exe" and the placeholder route
    ''' otherwise. The extension comparison is case-sensitive, so ".EXE" goes down the placeholder
    ''' route.
    ''' </summary>
    Private Function trySmartPin(Target As String, Optional Arguments As String = "", Optional WorkingDir As String = "", Optional IconPath As String = "", Optional IconIndex As Integer = Nothing, Optional WindowStyle As ProcessWindowStyle = Nothing, Optional HotKey As Keys = Nothing, Optional Description As String = "") As Boolean
        If IO.Path.GetExtension(txtTarget.Text) = ".exe" Then
            Return tryPinExeToTaskbar(Target, Arguments, WorkingDir, IconPath, IconIndex, WindowStyle, HotKey, Description)
        Else
            Return tryPinStuffToTaskbar(Target, Arguments, WorkingDir, IconPath, IconIndex, WindowStyle, HotKey, Description)
        End If
    End Function

    ''' <summary>
    ''' Shows the pressed combination in the textbox and suppresses the keystroke so it isn't typed.
    ''' F1 to F12 only update the text and leave CurrentHotKey unchanged.
    ''' </summary>
    Private Sub txtHotKey_KeyDown(sender As Object, e As KeyEventArgs) Handles txtHotKey.KeyDown
        Dim IsUnsupportedF As Boolean = e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12
        Dim IsLetter As Boolean = e.KeyCode >= Keys.A And e.KeyCode <= Keys.Z
        Dim IsNumber As Boolean = e.KeyCode >= Keys.D0 And e.KeyCode <= Keys.D9
        ' And binds tighter than Or, so this means PageUp through Home, or Insert, or any code
        ' from OemSemicolon to OemQuotes.
        Dim IsMark As Boolean = e.KeyCode >= Keys.PageUp And e.KeyCode <= Keys.Home Or e.KeyCode = Keys.Insert Or e.KeyCode >= Keys.OemSemicolon And e.KeyCode <= Keys.OemQuotes
        Dim KeyName As String = e.KeyCode.ToString
        Dim KeyNames As String
        If IsUnsupportedF Then
            If e.Control And e.Shift And e.Alt Then
                KeyNames = "Ctrl + Shift + Alt + " & KeyName
            ElseIf e.Control And e.Alt Then
                KeyNames = "Ctrl + Alt + " & KeyName
            ElseIf e.Control And e.Shift Then
                KeyNames = "Ctrl + Shift + " & KeyName
            ElseIf e.Control Then
                KeyNames = "Ctrl + " & KeyName
            ElseIf e.Alt Then
                KeyNames = "Alt + " & KeyName
            ElseIf e.Shift Then
                KeyNames = "Shift + " & KeyName
            Else
                KeyNames = KeyName
            End If
        Else
            ' Any other key shows "None" but does not reset CurrentHotKey.
            If IsLetter Or IsNumber Or IsMark Then
                ' Digit key names look like "D5", so the character at index 1 gives "5".
                If IsNumber Then KeyName = KeyName(1)
                If IsMark Then
                    ' Keys in the mark range with no case here, such as PageUp or Home, keep their
                    ' enum name.
                    Select Case e.KeyCode
                        Case Keys.OemMinus
                            KeyName = "-"
                        Case Keys.Oemplus
                            KeyName = "="
                        Case Keys.OemOpenBrackets
                            KeyName = "["
                        Case Keys.OemCloseBrackets
                            KeyName = "]"
                        Case Keys.OemPipe
                            KeyName = "\"
                        Case Keys.OemSemicolon
                            KeyName = ";"
                        Case Keys.OemQuotes
                            KeyName = "'"
                        Case Keys.OemQuestion
                            KeyName = "/"
                        Case Keys.OemPeriod
                            KeyName = "."
                        Case Keys.Oemcomma
                            KeyName = ","
                        Case Keys.Oemtilde
                            KeyName = "`"
                    End Select
                End If
                If e.Control And e.Shift And e.Alt Then
                    CurrentHotKey = e.KeyCode Or Keys.Control Or Keys.Shift Or Keys.Alt
                    KeyNames = "Ctrl + Shift + Alt + " & KeyName
                ElseIf e.Control And e.Shift Then
                    CurrentHotKey = e.KeyCode Or Keys.Control Or Keys.Shift
                    KeyNames = "Ctrl + Shift + " & KeyName
                Else
                    CurrentHotKey = e.KeyCode Or Keys.Control Or Keys.Alt
                    KeyNames = "Ctrl + Alt + " & KeyName
                End If
            Else
                KeyNames = "None"
            End If
        End If
        txtHotKey.Text = KeyNames
        e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' Runs the unpin verb on the textbox path, refreshes icons and closes the form on success. On
    ''' failure it shows LastErrMsg and keeps the form open.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If Not tryUnpinExeFromTaskbar(txtTarget.Text) Then
            MsgBox("Failed!" & vbCrLf & LastErrMsg, , "Failed...")
            Return
        End If
        RefreshIcon()
        Me.Close()
    End Sub

    Public Sub PinTargetToTaskbar()
        ' Window style is fixed to Normal. The hotkey is whatever txtHotKey_KeyDown last stored.
        If trySmartPin(txtTarget.Text, txtArgu.Text, txtWorkingDir.Text, IconPath, IconIndex, ProcessWindowStyle.Normal, CurrentHotKey, txtDesc.Text) Then
            MsgBox("Succeed to pin the Sticky Notes to taskbar.", , "OK!")
        Else
            MsgBox("Failed!" & vbCrLf & LastErrMsg, , "Failed...")
        End If
    End Sub
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim OSMajor As Integer = Environment.OSVersion.Version.Major
        Dim OSMinor As Integer = Environment.OSVersion.Version.Minor
        ' Both parts must pass separately: 6.1 and 6.2 pass, while 6.0 fails because its minor is
        ' 0.
        If Not (OSMajor >= 6 And OSMinor >= 1) Then
            MsgBox("This software is only designed for Win7/8. Your operating system is not supported.", , "Sorry!")
            End
            Me.Close()
        End If

        ' Defaults the target to "Sticky Note.exe" in the application's startup folder.
        txtTarget.Text = Application.StartupPath & "\Sticky Note.exe"
    End Sub
End Class
