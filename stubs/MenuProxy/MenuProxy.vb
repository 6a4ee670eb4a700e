' Stand-in for MainMenuProxy.MenuProxy, the COM server (MainMenuProxy.exe) that hosts the legacy,
' non-.NET modules. That server cannot be had here: this class opens a plain window for each named
' legacy module in this process, shows or hides it on request, and reports its closing.

''' <summary>Opens and tracks one plain window per legacy module name (e.g. "Checks", "OCAScodes~Change").</summary>
Public Class MenuProxy
    Private ReadOnly windows As New Dictionary(Of String, Form)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Raised when a module's window closes, with its DLL name, e.g. "TrendsChecks.dll" or "TrendsOCAScodes.dll~Change".</summary>
    Public Event ModuleClosed(ByRef moduleName As String)

    ''' <summary>The command that the hosted modules hand back to the bar ("Menu", "ButtBar", "dll~command"); the bar clears it once handled.</summary>
    Public Property Label2Value As String = ""

    ''' <summary>Opens the module's window, or brings back the one already open, and returns its handle.</summary>
    Public Function LoadModule(moduleName As String) As Integer
        Dim frm As Form = Nothing
        If Not windows.TryGetValue(moduleName, frm) OrElse frm.IsDisposed Then
            Dim parts = moduleName.Split("~"c)
            frm = New Form With {.Name = moduleName, .Text = "Trends " & String.Join(" ", parts),
                                 .StartPosition = FormStartPosition.CenterScreen, .Size = New Size(800, 560)}
            frm.Tag = "Trends" & parts(0) & ".dll" & If(parts.Length > 1, "~" & parts(1), "")
            AddHandler frm.FormClosed, AddressOf Window_FormClosed
            windows(moduleName) = frm
        End If
        frm.Show()
        frm.Activate()
        Return frm.Handle.ToInt32()
    End Function

    ''' <summary>
    ''' Shows the module's window when it is hidden or minimised, and hides it when it is showing.
    ''' DLLName is the module's DLL name, with "~" and its second action name when it has one.
    ''' </summary>
    Public Sub DLLVisibleToggle(dllName As String, buttonState As Short, owner As Object)
        Dim key = dllName.Replace(".dll", "").Replace(".DLL", "")
        If key.StartsWith("Trends", StringComparison.OrdinalIgnoreCase) Then key = key.Substring(6)
        Dim frm As Form = Nothing
        If Not windows.TryGetValue(key, frm) OrElse frm.IsDisposed Then Return
        If frm.Visible AndAlso frm.WindowState <> FormWindowState.Minimized Then
            frm.Hide()
        Else
            If frm.WindowState = FormWindowState.Minimized Then frm.WindowState = FormWindowState.Normal
            Dim ownerWindow = TryCast(owner, IWin32Window)
            If ownerWindow IsNot Nothing AndAlso Not frm.Visible Then frm.Show(ownerWindow) Else frm.Show()
            frm.Activate()
        End If
    End Sub

    Private Sub Window_FormClosed(sender As Object, e As FormClosedEventArgs)
        Dim frm = DirectCast(sender, Form)
        windows.Remove(frm.Name)
        Dim dllName = CStr(frm.Tag)
        RaiseEvent ModuleClosed(dllName)
    End Sub
End Class
