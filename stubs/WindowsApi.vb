' Stand-in for the Windows API functions the program declared from user32 and kernel32, which Mono on
' Linux does not have: GetAsyncKeyState answers from the X server's key map (libX11), GetTickCount
' from Environment.TickCount, and SetWindowLongPtr does nothing (the parent program's window is not here).
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace WindowsApi

    Public Module NativeMethods

        <DllImport("libX11.so.6")>
        Private Function XOpenDisplay(ByVal display_name As IntPtr) As IntPtr
        End Function

        <DllImport("libX11.so.6")>
        Private Function XQueryKeymap(ByVal display As IntPtr, <Out> ByVal keys_return As Byte()) As Integer
        End Function

        <DllImport("libX11.so.6")>
        Private Function XKeysymToKeycode(ByVal display As IntPtr, ByVal keysym As IntPtr) As Byte
        End Function

        Private Display As IntPtr = IntPtr.Zero
        Private DisplayTried As Boolean = False

        ' The X keysym of a key the program asks about, 0 (no key) for any other.
        Private Function KeySym(ByVal key As Keys) As Integer
            Select Case key
                Case Keys.Left : Return &HFF51
                Case Keys.Up : Return &HFF52
                Case Keys.Right : Return &HFF53
                Case Keys.Down : Return &HFF54
                Case Keys.R : Return &H72       ' r
                Case Keys.ShiftKey : Return &HFFE1   ' Shift_L
            End Select
            Return 0
        End Function

        ' &H8000 while the key is held down, 0 otherwise (and when there is no X display).
        Public Function GetAsyncKeyState(ByVal vKey As Keys) As Short
            If Not DisplayTried Then
                DisplayTried = True
                Try
                    Display = XOpenDisplay(IntPtr.Zero)     ' the display named by DISPLAY
                Catch ex As Exception
                    Display = IntPtr.Zero
                End Try
            End If
            If Display = IntPtr.Zero Then Return 0
            Dim keymap(31) As Byte
            XQueryKeymap(Display, keymap)
            Dim code As Integer = XKeysymToKeycode(Display, New IntPtr(KeySym(vKey)))
            If code <> 0 AndAlso (keymap(code \ 8) And (1 << (code Mod 8))) <> 0 Then Return &H8000S
            Return 0
        End Function

        Public Function GetTickCount() As Integer
            Return Environment.TickCount
        End Function

        ' Does nothing: there is no parent window to attach to.
        Public Function SetWindowLongPtr(ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
            Return 0
        End Function

    End Module

End Namespace
