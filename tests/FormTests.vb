<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Reaches Form1's private members as its own event handlers and buttons do.
''' </summary>
Module FormAccess
    ''' <summary>
    ''' NonPublic is included so that the private methods and fields of Form1 can be found, and
    ''' Instance so that only members of a form object match.
    ''' </summary>
    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public

    ''' <summary>
    ''' GetMethod looks the method up by name alone, so the name must not be overloaded. Invoke
    ''' writes any ByRef results back into Args, which is how VerbFromShell32 gets its verb name.
    ''' </summary>
    Function CallPrivate(Target As Object, Name As String, ParamArray Args As Object()) As Object
        Return GetType(Form1).GetMethod(Name, Flags).Invoke(Target, Args)
    End Function

    Function PrivateField(Form As Form1, Name As String) As Object
        Return GetType(Form1).GetField(Name, Flags).GetValue(Form)
    End Function

    ''' <summary>Raises txtHotKey's KeyDown with KeyData and returns the box's label.</summary>
    Function PressHotKey(Form As Form1, KeyData As Keys) As String
        ' The Controls indexer finds a control by its Name among the form's direct children only.
        Dim Box As Control = Form.Controls("txtHotKey")
        ' OnKeyDown is protected, so it is invoked by reflection. This raises the box's KeyDown
        ' handlers as a real key press would, without needing focus or a shown window.
        GetType(Control).GetMethod("OnKeyDown", Flags).Invoke(Box, {New KeyEventArgs(KeyData)})
        Return Box.Text
    End Function

    ''' <summary>Runs Click while a timer closes each message box it opens, and returns their captions.</summary>
    Function AnswerMessageBoxes(Click As Action) As String()
        Dim Captions As New List(Of String)
        ' A Windows Forms timer ticks only while a message loop pumps. The modal loop of each box
        ' that Click opens does that, so the boxes are closed from inside Click.
        Using Timer As New Timer With {.Interval = 200}
            AddHandler Timer.Tick,
                Sub()
                    ' ToArray takes a snapshot first, because closing a form changes
                    ' Application.OpenForms during the loop.
                    For Each Box In Application.OpenForms.OfType(Of Form).Where(Function(F) F.Modal).ToArray
                        Captions.Add(Box.Text)
                        Box.Close()
                    Next
                End Sub
            Timer.Start()
            Click()
        End Using
        Return Captions.ToArray
    End Function
End Module

Public Class FormTests
    <Fact>
    Sub StartOpensTheWindowAndPointsTargetNextToTheProgram()
        Using Form As New Form1
            Form.Show()
            ' The window's caption is checked once Show has run the form's startup code.
            Assert.Equal("Taskbar", Form.Text)
            Assert.Equal(Application.StartupPath & "\Sticky Note.exe", Form.Controls("txtTarget").Text)
        End Using
    End Sub

    <Fact>
    Sub HotKeyBoxLabelsLettersDigitsAndMarksWithTheirModifiers()
        Using Form As New Form1
            Assert.Equal("Ctrl + Alt + A", PressHotKey(Form, Keys.A Or Keys.Control Or Keys.Alt))
            Assert.Equal(Keys.A Or Keys.Control Or Keys.Alt, PrivateField(Form, "CurrentHotKey"))
            Assert.Equal("Ctrl + Shift + 5", PressHotKey(Form, Keys.D5 Or Keys.Control Or Keys.Shift))
            Assert.Equal(Keys.D5 Or Keys.Control Or Keys.Shift, PrivateField(Form, "CurrentHotKey"))
            Assert.Equal("Ctrl + Shift + Alt + Z", PressHotKey(Form, Keys.Z Or Keys.Control Or Keys.Shift Or Keys.Alt))
            ' Without Ctrl+Shift, at least Ctrl+Alt is given.
            Assert.Equal("Ctrl + Alt + -", PressHotKey(Form, Keys.OemMinus Or Keys.Shift))
            Assert.Equal(Keys.OemMinus Or Keys.Control Or Keys.Alt, PrivateField(Form, "CurrentHotKey"))
        End Using
    End Sub

    <Fact>
    Sub HotKeyBoxFunctionKeysChangeOnlyTheLabelAndOtherKeysShowNone()
        Using Form As New Form1
            PressHotKey(Form, Keys.A Or Keys.Control Or Keys.Alt)
            ' Function keys change only the label: CurrentHotKey still holds Ctrl+Alt+A, as the
            ' last assert shows.
            Assert.Equal("Ctrl + Alt + F5", PressHotKey(Form, Keys.F5 Or Keys.Control Or Keys.Alt))
            Assert.Equal("Shift + F12", PressHotKey(Form, Keys.F12 Or Keys.Shift))
            ' Space with Ctrl is not an accepted key, so the label reads None.
            Assert.Equal("None", PressHotKey(Form, Keys.Space Or Keys.Control))
            Assert.Equal(Keys.A Or Keys.Control Or Keys.Alt, PrivateField(Form, "CurrentHotKey"))
        End Using
    End Sub
End Class
