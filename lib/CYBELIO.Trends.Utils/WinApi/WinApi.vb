Namespace CYBELIO.Trends.Utils.WinApi
    ''' <summary>
    ''' The window calls the program makes on its own windows (the bar, its forms and the modules,
    ''' all in this process), done through Windows Forms. A handle names a Control of this process.
    ''' </summary>
    Public Class WinApi
        Public Const WM_SETHOTKEY As Integer = &H32

        Public Enum ShowWindowCommands
            Hide = 0
            Normal = 1
            Minimize = 6
            SW_RESTORE = 9
        End Enum

        Private Shared Function FormOf(hWnd As IntPtr) As Form
            Dim ctl = Control.FromHandle(hWnd)
            If ctl Is Nothing OrElse ctl.IsDisposed Then Return Nothing
            Return If(TryCast(ctl, Form), ctl.FindForm())
        End Function

        ''' <summary>True when the handle names a live window of this process.</summary>
        Public Shared Function IsWindow(hWnd As IntPtr) As Boolean
            Dim ctl = Control.FromHandle(hWnd)
            Return ctl IsNot Nothing AndAlso Not ctl.IsDisposed
        End Function

        ''' <summary>Shows the window, restoring it when minimized, and activates it.</summary>
        Public Shared Function SetForegroundWindow(hWnd As Integer) As Boolean
            Dim frm = FormOf(New IntPtr(hWnd))
            If frm Is Nothing Then Return False
            If Not frm.Visible Then frm.Show()
            If frm.WindowState = FormWindowState.Minimized Then frm.WindowState = FormWindowState.Normal
            frm.BringToFront()
            frm.Activate()
            Return True
        End Function

        ''' <summary>Hides, shows, minimizes or restores the window.</summary>
        Public Shared Function SetWindowState(hWnd As Integer, state As ShowWindowCommands) As Boolean
            Dim frm = FormOf(New IntPtr(hWnd))
            If frm Is Nothing Then Return False
            Dim wasVisible = frm.Visible
            Select Case state
                Case ShowWindowCommands.Hide
                    frm.Hide()
                Case ShowWindowCommands.Minimize
                    frm.Show()
                    frm.WindowState = FormWindowState.Minimized
                Case ShowWindowCommands.Normal
                    frm.Show()
                    frm.WindowState = FormWindowState.Normal
                Case ShowWindowCommands.SW_RESTORE
                    frm.Show()
                    If frm.WindowState = FormWindowState.Minimized Then frm.WindowState = FormWindowState.Normal
            End Select
            Return wasVisible
        End Function

        ''' <summary>
        ''' Sends a message to a window. WM_SETHOTKEY (wParam: virtual key in the low byte,
        ''' HOTKEYF_SHIFT 1 / CONTROL 2 / ALT 4 in the high byte; 0 removes it) makes that key
        ''' activate the window; returns 1 when set, 2 when another window held the key, 0 for
        ''' no window.
        ''' </summary>
        Public Shared Function SendMessage(hWnd As Integer, msg As Integer, wParam As Integer, lParam As Integer) As Integer
            Select Case msg
                Case WM_SETHOTKEY
                    If Not IsWindow(New IntPtr(hWnd)) Then Return 0
                    Return HotKeyFilter.Instance.SetHotKey(New IntPtr(hWnd), wParam)
                Case Else
                    Throw New NotSupportedException($"Window message &H{msg:X} is not supported.")
            End Select
        End Function

        ''' <summary>Turns key presses in this process into window activation for the hot keys set.</summary>
        Private Class HotKeyFilter
            Implements IMessageFilter

            Private Const WM_KEYDOWN As Integer = &H100
            Private Const WM_SYSKEYDOWN As Integer = &H104
            Private Shared _instance As HotKeyFilter
            Private ReadOnly hotKeys As New Dictionary(Of Keys, IntPtr)

            Public Shared ReadOnly Property Instance As HotKeyFilter
                Get
                    If _instance Is Nothing Then
                        _instance = New HotKeyFilter()
                        Application.AddMessageFilter(_instance)
                    End If
                    Return _instance
                End Get
            End Property

            Public Function SetHotKey(hWnd As IntPtr, wParam As Integer) As Integer
                For Each k In hotKeys.Where(Function(p) p.Value = hWnd).Select(Function(p) p.Key).ToList()
                    hotKeys.Remove(k)
                Next
                If wParam = 0 Then Return 1
                Dim key = CType(wParam And &HFF, Keys)
                Dim mods = (wParam >> 8) And &HFF
                If (mods And 1) <> 0 Then key = key Or Keys.Shift
                If (mods And 2) <> 0 Then key = key Or Keys.Control
                If (mods And 4) <> 0 Then key = key Or Keys.Alt
                Dim taken = hotKeys.ContainsKey(key) AndAlso IsWindow(hotKeys(key))
                hotKeys(key) = hWnd
                Return If(taken, 2, 1)
            End Function

            Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
                If m.Msg <> WM_KEYDOWN AndAlso m.Msg <> WM_SYSKEYDOWN Then Return False
                Dim key = CType(m.WParam.ToInt32() And &HFFFF, Keys) Or Control.ModifierKeys
                Dim target As IntPtr
                If Not hotKeys.TryGetValue(key, target) Then Return False
                If Not IsWindow(target) Then
                    hotKeys.Remove(key)
                    Return False
                End If
                Return SetForegroundWindow(target.ToInt32())
            End Function
        End Class
    End Class
End Namespace
