' The counts are Keyboard's module fields, shared by all tests: each test asserts on differences.
Public Class KeyboardTests

    Private Shared Function Form1() As TestLockApp.Form1
        Return Global.TestLockApp.My.MyProject.Forms.Form1
    End Function

    Private Shared Function Counts() As Integer()
        Return {altf4count, altesccount, alttabcount, ctrlesccount, startmenucount}
    End Function

    ''' <summary>
    ''' Types keys with xdotool into the window titled name, pumping this thread's messages until
    ''' done() or a few seconds pass, then a little longer so that key releases are read too.
    ''' </summary>
    Private Shared Sub Type(ByVal name As String, ByVal keys As String, ByVal done As Func(Of Boolean))
        Dim xdotool = Process.Start("xdotool", "search --sync --name ^" & name & "$ windowfocus --sync key " & keys)
        Dim deadline = Now.AddSeconds(3)
        Do Until (xdotool.HasExited AndAlso done()) OrElse Now > deadline
            Application.DoEvents()
        Loop
        deadline = Now.AddMilliseconds(300)
        Do Until Now > deadline
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Types keys into the shown Form1 and checks that the count at index, and no other, rises,
    ''' and that label shows it.
    ''' </summary>
    Private Shared Sub AssertBlocked(ByVal keys As String, ByVal index As Integer, ByVal label As Func(Of Label))
        Dim before = Counts()
        Type("Form1", keys, Function() Counts()(index) > before(index))
        Dim after = Counts()
        For i = 0 To after.Length - 1
            If i = index Then Assert.True(after(i) > before(i), keys) Else Assert.Equal(before(i), after(i))
        Next
        Assert.Equal(CStr(after(index)), label().Text)
    End Sub

    <Fact>
    Public Sub ShowingForm1InstallsTheHook()
        Form1().Show()
        Assert.NotEqual(0, KeyboardHandle)
        Assert.Equal("Keyboard hooked", Form1().Label5.Text)
        Form1().Close()
    End Sub

    <Fact>
    Public Sub AltCombinationsAndStartKeyAreCountedInTheirLabels()
        Form1().Show()
        AssertBlocked("alt+Tab", 2, Function() Form1().Label3)
        AssertBlocked("alt+Escape", 1, Function() Form1().Label2)
        AssertBlocked("alt+F4", 0, Function() Form1().Label1)
        AssertBlocked("super", 4, Function() Form1().Label6)
        Form1().Close()
    End Sub

    <Fact>
    Public Sub CtrlEscAndCtrlAltEscAreCountedAsCtrlEsc()
        Form1().Show()
        AssertBlocked("ctrl+Escape", 3, Function() Form1().Label4)
        AssertBlocked("ctrl+alt+Escape", 3, Function() Form1().Label4)
        Form1().Close()
    End Sub

    <Fact>
    Public Sub OtherKeysAndNegativeCodesArePassedOn()
        Dim before = Counts()
        For Each key In {New KBDLLHOOKSTRUCT With {.vkCode = VK_TAB}, New KBDLLHOOKSTRUCT With {.vkCode = VK_ESCAPE},
                         New KBDLLHOOKSTRUCT With {.vkCode = AscW("A"c), .flags = &H20}}
            Assert.Equal(0, KeyboardCallback(0, &H100, key))
        Next
        Assert.Equal(0, KeyboardCallback(-1, &H100, New KBDLLHOOKSTRUCT With {.vkCode = VK_TAB, .flags = &H20}))
        Assert.Equal(before, Counts())
    End Sub

    <Fact>
    Public Sub ClosingForm1RemovesTheHook()
        Form1().Show()
        Form1().Close()
        Dim other As New Form With {.Text = "Other"}
        other.Show()
        Dim before = Counts()
        Type("Other", "alt+Tab", Function() False)
        other.Close()
        Assert.Equal(before, Counts())
    End Sub
End Class
