' Installs a global low-level keyboard hook that suppresses Ctrl+Esc, Alt+Tab, Alt+Esc, Alt+F4 and
' both Windows keys, and shows per-combination counts on Form1 labels. HookKeyboard registers
' KeyboardCallback. That callback asks IsHooked whether each event matches a blocked combination,
' returns 1 to swallow it, and otherwise passes it to CallNextHookEx. IsHooked reports each
' blocked key-down to HookedState, which bumps a module-level counter and refreshes the labels.
' KeyboardHandle is shared by every routine here, and zero means no hook is installed.
Imports System.Runtime.InteropServices
Module Keyboard

    Private Const HC_ACTION As Int32 = 0
    Private Const LLKHF_EXTENDED As Int32 = &H1
    Private Const LLKHF_INJECTED As Int32 = &H10
    Private Const LLKHF_ALTDOWN As Int32 = &H20
    Private Const LLKHF_UP As Int32 = &H80
    Private Const WH_KEYBOARD_LL As Int32 = 13

    Public Const VK_TAB As Integer = &H9
    Public Const VK_CONTROL As Integer = &H11
    Public Const VK_ESCAPE As Integer = &H1B
    Public Const VK_DELETE As Integer = &H2E
    Public Const VK_F4 As Integer = &H73
    Public Const VK_STARTKEY As Integer = &H5B
    Public Const VK_RIGHTSTARTKEY As Integer = &H5C

    ''' <summary>
    ''' Handle returned by SetWindowsHookEx and passed back to CallNextHookEx and
    ''' UnhookWindowsHookEx; zero when installation failed or never happened.
    ''' </summary>
    Public KeyboardHandle As Int32
    Public altf4count As Integer = 0
    Public altesccount As Integer = 0
    Public alttabcount As Integer = 0
    Public ctrlesccount As Integer = 0
    Public startmenucount As Integer = 0


    Public Declare Function UnhookWindowsHookEx Lib "user32" (ByVal hHook As Int32) As Int32
    Public Declare Function SetWindowsHookEx Lib "user32" Alias "SetWindowsHookExA" (ByVal idHook As Int32, ByVal lpfn As KeyboardHookDelegate, ByVal hmod As Int32, ByVal dwThreadId As Int32) As Int32
    Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Int32) As Int32
    Private Declare Function CallNextHookEx Lib "user32" (ByVal hHook As Int32, ByVal nCode As Int32, ByVal wParam As Int32, ByRef lParam As KBDLLHOOKSTRUCT) As Int32
    Private Declare Function GetModuleHandleA Lib "kernel32.dll" (ByVal lpModuleName As IntPtr) As IntPtr

    Public Structure KBDLLHOOKSTRUCT
        Public vkCode As Integer
        Public scanCode As Integer
        Public flags As Integer
        Public time As Integer
        Public dwExtraInfo As Integer
    End Structure

    Public Function IsHooked(ByRef Hookstruct As KBDLLHOOKSTRUCT) As Boolean

        ' Ctrl is not reported in the event flags, so its live state is queried; bit &H8000 of
        ' GetAsyncKeyState is set while the key is held.
        If Hookstruct.vkCode = VK_ESCAPE And (GetAsyncKeyState(VK_CONTROL) And &H8000) <> 0 Then
            ' Both key-down and key-up events are swallowed, but only key-down (LLKHF_UP clear) is
            ' counted, so one press adds exactly one.
            If (Hookstruct.flags And LLKHF_UP) = 0 Then HookedState("Ctrl + Esc blocked")
            Return True
        End If

        If Hookstruct.vkCode = VK_TAB And (Hookstruct.flags And LLKHF_ALTDOWN) <> 0 Then
            If (Hookstruct.flags And LLKHF_UP) = 0 Then HookedState("Alt + Tab blocked")
            Return True
        End If

        If Hookstruct.vkCode = VK_ESCAPE And (Hookstruct.flags And LLKHF_ALTDOWN) <> 0 Then
            If (Hookstruct.flags And LLKHF_UP) = 0 Then HookedState("Alt + Escape blocked")
            Return True
        End If

        If Hookstruct.vkCode = VK_F4 And (Hookstruct.flags And LLKHF_ALTDOWN) <> 0 Then
            If (Hookstruct.flags And LLKHF_UP) = 0 Then HookedState("Alt + F4 blocked")
            Return True
        End If

        ' The Windows keys are blocked on their own, with no modifier required.
        If Hookstruct.vkCode = VK_STARTKEY Or Hookstruct.vkCode = VK_RIGHTSTARTKEY Then
            If (Hookstruct.flags And LLKHF_UP) = 0 Then HookedState("Start Menu Blocked")
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Text picks the counter to increment; text that matches none increments nothing but still
    ''' refreshes the labels. A label is left unchanged while its counter is zero, and each count is
    ''' converted implicitly to a string.
    ''' </summary>
    Private Sub HookedState(ByVal Text As String)
        If Text = "Alt + Tab blocked" Then
            alttabcount = alttabcount + 1
        ElseIf Text = "Alt + Escape blocked" Then
            altesccount = altesccount + 1
        ElseIf Text = "Alt + F4 blocked" Then
            altf4count = altf4count + 1
        ElseIf Text = "Ctrl + Esc blocked" Then
            ctrlesccount = ctrlesccount + 1
        ElseIf Text = "Start Menu Blocked" Then
            startmenucount = startmenucount + 1
        End If

        If altf4count > 0 Then
            Form1.Label1.Text = altf4count
        End If
        If altesccount > 0 Then
            Form1.Label2.Text = altesccount
        End If
        If alttabcount > 0 Then
            Form1.Label3.Text = alttabcount
        End If
        If ctrlesccount > 0 Then
            Form1.Label4.Text = ctrlesccount
        End If
        If startmenucount > 0 Then
            Form1.Label6.Text = startmenucount
        End If


    End Sub
    Delegate Function KeyboardHookDelegate(ByVal Code As Int32, ByVal wParam As Int32, ByRef lParam As KBDLLHOOKSTRUCT) As Int32

    Public Function KeyboardCallback(ByVal Code As Int32, ByVal wParam As Int32, ByRef lParam As KBDLLHOOKSTRUCT) As Int32

        ' A negative code must go straight to the next hook unprocessed; the empty branch falls
        ' through to CallNextHookEx.
        If (Code < 0) Then
        ElseIf (IsHooked(lParam)) Then
            ' A nonzero return stops the event from reaching later hooks and the focused window.
            Return 1
        End If

        Return CallNextHookEx(KeyboardHandle, Code, wParam, lParam)
    End Function

    ''' <summary>
    ''' Holds a reference to the delegate so the garbage collector cannot reclaim it while native
    ''' code still calls it.
    ''' </summary>
    <MarshalAs(UnmanagedType.FunctionPtr)> Private callback As KeyboardHookDelegate
    Public Sub HookKeyboard()
        callback = AddressOf KeyboardCallback
        ' A thread id of zero hooks every thread on the desktop, as a low-level hook requires.
        KeyboardHandle = SetWindowsHookEx(WH_KEYBOARD_LL, callback, _
            GetModuleHandleA(IntPtr.Zero), Nothing)

        CheckHooked()
    End Sub

    Public Sub CheckHooked()
        If Hooked() Then
            Form1.Label5.Text = "Keyboard hooked"
        Else
            Form1.Label5.Text = "Keyboard not hooked"
        End If
    End Sub

    Private Function Hooked()
        Return Not (KeyboardHandle = 0)
    End Function

    Public Sub UnhookKeyboard()
        ' Skips the call when no hook exists; KeyboardHandle is not cleared afterwards, so Hooked
        ' still reports true.
        If Hooked() Then UnhookWindowsHookEx(KeyboardHandle)
    End Sub


End Module
