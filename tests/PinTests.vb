''' <summary>
''' The pin and unpin jobs, through Form1's own calls and the shell's stand-in. Each test uses a
''' file of its own in the temp folder and deletes the links it pinned.
''' </summary>
Public Class PinTests
    Private Shared Function NewTempFile(Extension As String) As String
        ' The "N" format gives 32 hex digits with no hyphens, so each call makes a new, empty
        ' file.
        Dim FilePath As String = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString("N") & Extension)
        IO.File.WriteAllBytes(FilePath, {})
        Return FilePath
    End Function

    Private Shared Function VerbFromShell32(Form As Form1, VerbID As Form1.Shell32VerbID) As String
        ' The second slot receives the verb name, because Invoke copies the ByRef argument back
        ' into Args.
        Dim Args As Object() = {VerbID, Nothing}
        Assert.True(CallPrivate(Form, "tryGetVerbFromShell32", Args))
        Return Args(1)
    End Function

    Private Shared Function TrySmartPin(Form As Form1, Target As String, HotKey As Keys, Description As String) As Boolean
        ' The target box is set as well as passed, in case the form reads it during the pin.
        Form.Controls("txtTarget").Text = Target
        Return CallPrivate(Form, "trySmartPin", Target, "", "", Nothing, 0, ProcessWindowStyle.Normal, HotKey, Description)
    End Function

    ''' <summary>Runs Test with a form, an empty exe in the temp folder and its pinned link's path, then deletes both files.</summary>
    Private Shared Sub WithTempExe(Test As Action(Of Form1, String, String))
        Dim ExePath As String = NewTempFile(".exe")
        Using Form As New Form1
            ' The link is named after the exe's name without extension, the same name
            ' ShellFolderItem looks for.
            Dim LnkPath As String = Form.PinnedLnkPathOf(IO.Path.GetFileNameWithoutExtension(ExePath))
            Try
                Test(Form, ExePath, LnkPath)
            Finally
                IO.File.Delete(LnkPath)
                IO.File.Delete(ExePath)
            End Try
        End Using
    End Sub

    <Fact>
    Sub UnpinRemovesThePinnedLink()
        WithTempExe(
            Sub(Form, ExePath, LnkPath)
                ' Before pinning no link exists, so the only verb offered is the pin verb.
                Assert.True(Form.tryDoVerb(ExePath, VerbFromShell32(Form, Form1.Shell32VerbID.PinToTaskbar)))
                Assert.True(IO.File.Exists(LnkPath))
                ' Once the link exists, the file offers the unpin verb instead.
                Assert.True(Form.isVerbAvailable(ExePath, VerbFromShell32(Form, Form1.Shell32VerbID.UnpinFromTaskbar)))

                Assert.True(Form.tryUnpinExeFromTaskbar(ExePath))
                Assert.False(IO.File.Exists(LnkPath))
                ' A second unpin finds nothing pinned and returns False.
                Assert.False(Form.tryUnpinExeFromTaskbar(ExePath))

                ' Clicking Unpin with nothing pinned says it failed and leaves the window open.
                Form.Controls("txtTarget").Text = ExePath
                Form.Show()
                Assert.Equal({"Failed..."}, AnswerMessageBoxes(Sub() CallPrivate(Form, "Button2_Click", Form, EventArgs.Empty)))
                Assert.True(Form.Visible)
            End Sub)
    End Sub

    <Fact>
    Sub PinExeWritesItsLinkWithTheHotKeyAndDescription()
        WithTempExe(
            Sub(Form, ExePath, LnkPath)
                ' Ctrl (&H20000) and Alt (&H40000) are shifted right by 8 to &H200 and &H400. So
                ' the stored hotkey is &H600 Or Keys.A.
                Assert.True(TrySmartPin(Form, ExePath, Keys.A Or Keys.Control Or Keys.Alt, "Notes"))
                Dim Link As New LinkFile(LnkPath)
                Assert.Equal(ExePath, Link.Target)
                Assert.Equal({"Notes"}, Link.Strings)
                Assert.Equal(&H600 Or Keys.A, Link.HotKey)
            End Sub)
    End Sub

    <Fact>
    Sub PinOtherFileLinksItThroughARandomPlaceholderThatIsDeleted()
        Dim TxtPath As String = NewTempFile(".txt")
        Using Form As New Form1
            ' PinnedLnkPathOf("x") is used only to find the pinned folder. Backslashes are turned
            ' into the platform separator.
            Dim PinnedFolder As String = IO.Path.GetDirectoryName(Form.PinnedLnkPathOf("x").Replace("\", IO.Path.DirectorySeparatorChar))
            IO.Directory.CreateDirectory(PinnedFolder)
            ' The files present before the pin are recorded, so only the link the pin adds is
            ' counted.
            Dim Before As String() = IO.Directory.GetFiles(PinnedFolder)
            ' Added starts empty, so the cleanup loop is safe if the pin throws before the
            ' listing.
            Dim Added As String() = {}
            Try
                Assert.True(TrySmartPin(Form, TxtPath, Keys.None, ""))
                Added = IO.Directory.GetFiles(PinnedFolder).Except(Before).ToArray
                Dim LnkPath As String = Assert.Single(Added)
                Assert.Equal(TxtPath, New LinkFile(LnkPath).Target)
                ' No exe named after the link may be left in the temp folder.
                Assert.False(IO.File.Exists(IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetFileNameWithoutExtension(LnkPath) & ".exe")))
            Finally
                For Each LnkPath In Added
                    IO.File.Delete(LnkPath)
                Next
                IO.File.Delete(TxtPath)
            End Try
        End Using
    End Sub

    <Fact>
    Sub PinMissingTargetFailsWithTheParseNameMessage()
        Using Form As New Form1
            ' A fresh GUID name means the file never exists, so ParseName returns Nothing.
            Assert.False(TrySmartPin(Form, IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString("N") & ".exe"), Keys.None, ""))
            ' The message must match exactly, spelling included.
            Assert.Equal("ParseName returned nothing. FilePath is invaild.", PrivateField(Form, "LastErrMsg"))
        End Using
    End Sub
End Class
