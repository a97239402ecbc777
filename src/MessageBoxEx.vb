' Shows standard Windows Forms message boxes and moves each one using a hook installed just before
' it opens. A Show overload that takes a caption stores the owner in shared state, and Initialize
' installs a WH_CALLWNDPROCRET hook on the calling thread. MessageBox.Show then runs, and
' MessageBoxProc watches the messages it returns. On the first WM_INITDIALOG, it moves that window
' with MoveMessageBox, brings it forward and removes the hook.
' Because the hook handle and the owner are shared fields, only one such box can be pending at a
' time.
Imports System.Runtime.InteropServices
Public NotInheritable Class MessageBoxEx

#Region "Constants"
    
    ''' <summary>
    ''' Handle of the pending hook. It is non-zero from Initialize until MessageBoxProc unhooks, and
    ''' Initialize refuses to run while it is set.
    ''' </summary>
    Private Shared _hook As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' This hook type delivers each message after the window procedure has handled it, with a
    ''' Cwpretstruct at lParam.
    ''' </summary>
    Private Shared WH_CALLWNDPROCRET As Integer = &HC
    ''' <summary>
    ''' Owner of the box being shown. MoveMessageBox reads it from inside the hook, so it must be set
    ''' before Initialize.
    ''' </summary>
    Private Shared _owner As Form
    ''' <summary>
    ''' The message a dialog box receives before it is shown; the hook waits for it.
    ''' </summary>
    Private Const WM_INITDIALOG As Integer = &H110
    ''' <summary>
    ''' Keeps the hook's delegate alive while native code holds it.
    ''' </summary>
    Private Shared ReadOnly _hookProc As HookProc = AddressOf MessageBoxProc

#End Region ' Constants

    ''' <summary>
    ''' The private constructor means the class is used only through its shared members.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "Structures"
    
    ''' <summary>
    ''' Managed layout of the record the hook receives at lParam. Fields are read by position, so
    ''' their order and types must stay as they are.
    ''' </summary>
    Public Structure Cwpretstruct
        Public lResult As IntPtr
        Public lParam As IntPtr
        Public wParam As IntPtr
        Public message As UInteger
        Public hwnd As IntPtr
    End Structure

#End Region ' Structures

#Region "Methodes"
    
    Private Declare Sub MoveWindow Lib "user32.dll" Alias "MoveWindow" (ByVal hWnd As IntPtr, ByVal x As Int32, ByVal y As Int32, ByVal nWidth As Int32, ByVal nHeight As Int32, ByVal bRepaint As Boolean)

    Private Delegate Function HookProc(nCode As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
    
    Private Declare Function CallNextHookEx Lib "user32.dll" (idHook As IntPtr, nCode As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr

    <DllImport("user32.dll", EntryPoint:="SetWindowsHookEx", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function SetWindowsHookEx(idHook As Integer, lpfn As HookProc, hInstance As IntPtr, threadId As Integer) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="UnhookWindowsHookEx", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Sub UnhookWindowsHookEx(idHook As IntPtr)
    End Sub

    ''' <summary>
    ''' Fills the Rectangle as left, top, right, bottom, so its Width and Height fields hold the
    ''' right and bottom edges rather than sizes.
    ''' </summary>
    Private Declare Sub GetWindowRect Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpRect As Rectangle)

    Private Declare Sub SetForegroundWindow Lib "USER32.DLL" (ByVal hWnd As IntPtr)

    Private Declare Function GetCurrentThreadId Lib "kernel32.dll" Alias "GetCurrentThreadId" () As Integer


#Region "Show"
    ''' <summary>
    ''' Overloads without a caption use Application.ProductName and forward to the caption
    ''' overloads, which do the hooking.
    ''' </summary>
    Public Shared Function Show(owner As Form, text As String) As DialogResult
        Dim caption = Application.ProductName
        Return Show(owner, text, caption, MessageBoxButtons.OK, MessageBoxIcon.None)
    End Function
    
    Public Shared Function Show(owner As Form, text As String, buttons As MessageBoxButtons) As DialogResult
        Dim caption = Application.ProductName
        Return Show(owner, text, caption, buttons, MessageBoxIcon.None)
    End Function
 
    Public Shared Function Show(owner As Form, text As String, icon As MessageBoxIcon) As DialogResult
        Dim caption = Application.ProductName
        Return Show(owner, text, caption, MessageBoxButtons.OK, icon)
    End Function
 
    Public Shared Function Show(owner As Form, text As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
        Dim caption = Application.ProductName
        Return Show(owner, text, caption, buttons, icon)
    End Function
 
    Public Shared Function Show(owner As Form, text As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As DialogResult
        Dim caption = Application.ProductName
        Return Show(owner, text, caption, buttons, icon, defaultButton)
    End Function
    
    Public Shared Function Show(owner As Form, text As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton, options As MessageBoxOptions) As DialogResult
        Dim caption = Application.ProductName
        Return Show(owner, text, caption, buttons, icon, defaultButton, options)
    End Function
   
    Public Shared Function Show(owner As Form, text As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton, options As MessageBoxOptions, helpFilePath As String) As DialogResult
        Dim caption = Application.ProductName
        Return Show(owner, text, caption, buttons, icon, defaultButton, options, helpFilePath)
    End Function
#End Region

#Region "Show"
    Public Shared Function Show(owner As Form, text As String, caption As String) As DialogResult
        Return Show(owner, text, caption, MessageBoxButtons.OK, MessageBoxIcon.None)
    End Function

    Public Shared Function Show(owner As Form, text As String, caption As String, buttons As MessageBoxButtons) As DialogResult
        Return Show(owner, text, caption, buttons, MessageBoxIcon.None)
    End Function

    Public Shared Function Show(owner As Form, text As String, caption As String, icon As MessageBoxIcon) As DialogResult
        Return Show(owner, text, caption, MessageBoxButtons.OK, icon)
    End Function

    ''' <summary>
    ''' Each overload that calls MessageBox.Show sets _owner and installs the hook first. If a hook
    ''' is still pending, Initialize throws NotSupportedException and no box is shown.
    ''' </summary>
    Public Shared Function Show(owner As Form, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
        _owner = owner
        Initialize()
        Return MessageBox.Show(owner, text, caption, buttons, icon)
    End Function

    Public Shared Function Show(owner As Form, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As DialogResult
        _owner = owner
        Initialize()
        Return MessageBox.Show(owner, text, caption, buttons, icon, defaultButton)
    End Function

    Public Shared Function Show(owner As Form, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton, options As MessageBoxOptions) As DialogResult
        _owner = owner
        Initialize()
        Return MessageBox.Show(owner, text, caption, buttons, icon, defaultButton, options)
    End Function

    Public Shared Function Show(owner As Form, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton, options As MessageBoxOptions, helpFilePath As String) As DialogResult
        _owner = owner
        Initialize()
        Return MessageBox.Show(owner, text, caption, buttons, icon, defaultButton, options, helpFilePath)
    End Function
#End Region

    Private Shared Function MessageBoxProc(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

        ' Negative codes are passed on untouched, as the hook protocol requires.
        If nCode < 0 Then
            Return CallNextHookEx(_hook, nCode, wParam, lParam)
        Else
            Dim cwp As Cwpretstruct = CType(Marshal.PtrToStructure(lParam, GetType(Cwpretstruct)), Cwpretstruct)
            ' Saved before unhooking so the chain call below still uses the handle this hook was
            ' installed with.
            Dim nextHook As IntPtr = _hook

            ' The first WM_INITDIALOG triggers the move and ends the hook.
            If cwp.message = WM_INITDIALOG Then
                ' Failures are swallowed so the hook is still removed. For example, an owner of
                ' Nothing makes MoveMessageBox throw, and the box keeps its default position.
                Try
                    Call MoveMessageBox(cwp.hwnd)
                    Call SetForegroundWindow(cwp.hwnd)
                Catch ex As Exception
                End Try

                ' Removing the hook here makes it one-shot, so later messages on the thread are
                ' left alone.
                UnhookWindowsHookEx(_hook)
                _hook = IntPtr.Zero
            End If

            Return CallNextHookEx(nextHook, nCode, wParam, lParam)
        End If

    End Function
    
    ''' <summary>
    ''' Computes a centred position for the box and moves it without changing its size.
    ''' </summary>
    Private Shared Sub MoveMessageBox(hChildWnd As IntPtr)
        Dim parentScreen As Screen = Screen.FromHandle(_owner.Handle)
        Dim ChildRect As Rectangle = New Rectangle(0, 0, 0, 0)
        Dim ParentRect As Rectangle = New Rectangle(0, 0, 0, 0)
        GetWindowRect(hChildWnd, ChildRect)
        GetWindowRect(_owner.Handle, ParentRect)
        ' Right minus left and bottom minus top give the size; for example, left 100 and right 400
        ' give a width of 300.
        Dim childWidth As Integer = ChildRect.Width - ChildRect.X
        Dim childHeight As Integer = ChildRect.Height - ChildRect.Y
        Dim childLeft As Integer
        Dim childTop As Integer
        ' For a minimised or maximised owner, the owner's rectangle is ignored and the box is
        ' centred in the working area of the owner's screen.
        If _owner.WindowState = FormWindowState.Minimized Or _owner.WindowState = FormWindowState.Maximized Then
            ' CInt rounds halves to even, so a box 301 wide gives CInt(150.5) = 150.
            childLeft = parentScreen.WorkingArea.Left + CInt((parentScreen.WorkingArea.Right - parentScreen.WorkingArea.Left) / 2) - CInt(childWidth / 2)
            childTop = parentScreen.WorkingArea.Top + CInt((parentScreen.WorkingArea.Bottom - parentScreen.WorkingArea.Top) / 2) - CInt(childHeight / 2)
        Else
            Dim width As Integer = CInt(childWidth / 2)
            ' Centre of the owner minus half the box: owner left 100, right 700 and a box 300 wide
            ' give 100 + 300 - 150 = 250.
            childLeft = ParentRect.Left + CInt((ParentRect.Width - ParentRect.X) / 2) - width
            ' A box past the working area's left or right edge is moved to that edge. With a
            ' working area from 0 to 1920, the 250 above passes both tests and stays.
            If childLeft < parentScreen.WorkingArea.Left Then
                childLeft = parentScreen.WorkingArea.Left
            ElseIf (childLeft + (width * 2)) > parentScreen.WorkingArea.Right Then
                childLeft = parentScreen.WorkingArea.Right - childWidth
            End If

            Dim height As Integer = CInt(childHeight / 2)
            ' Same centring and clamping vertically, using the top and bottom edges.
            childTop = ParentRect.Top + CInt((ParentRect.Height - ParentRect.Y) / 2) - height
            If childTop < parentScreen.WorkingArea.Top Then
                childTop = parentScreen.WorkingArea.Top
            ElseIf (childTop + (height * 2)) > parentScreen.WorkingArea.Bottom Then
                childTop = parentScreen.WorkingArea.Bottom - childHeight
            End If
        End If

        ' Width and height are passed back unchanged, so only the position changes.
        MoveWindow(hChildWnd, childLeft, childTop, childWidth, childHeight, True)

    End Sub

    Private Shared Sub Initialize()
        ' A second Show while the first box's hook is still installed fails here.
        If _hook <> IntPtr.Zero Then
            Throw New NotSupportedException("multiple calls are not supported")
        End If

        ' A zero module handle with the current thread's id installs a thread-local hook, so only
        ' windows on this UI thread are seen.
        _hook = SetWindowsHookEx(WH_CALLWNDPROCRET, _hookProc, IntPtr.Zero, GetCurrentThreadId())
    End Sub
#End Region ' Methodes

End Class
