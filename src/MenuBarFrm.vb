Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Common
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Utils
Imports CYBELIO.Trends.Winforms
Imports TrendsBar
Imports Serilog


Partial Friend Class MenuBarFrm

    ''' <summary>
    ''' Set once, when the instance is constructed.
    ''' </summary>
    Public ReadOnly Property FormLoadedDateTime As Date = Now()

    Private Property MenuForm As MainMenuFrm
    Private Property IsFormLoaded As Boolean
    Private ReadOnly businessLogic As IBusinessLogic

    Public Sub New(businessLogic As IBusinessLogic)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.businessLogic = businessLogic

        MenuForm = New MainMenuFrm(businessLogic)

        'make it invisible so it doesn't distort the top menu title bar appearance
        Me.Size = New Size(0, 0)
        Me.Opacity = 0

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub MenuBarFrm_Resize(ByVal eventSender As Object, eventArgs As EventArgs) Handles MyBase.Resize

        ' Resize also fires while the designer sets the minimised state, so nothing is reopened
        ' before Shown.
        If Me.IsFormLoaded Then
            ' The user restored the helper window: minimise it again and bring the menu form back
            ' to normal with its menu reopened.
            If Me.WindowState <> FormWindowState.Minimized Then

                Me.WindowState = FormWindowState.Minimized
                MenuForm.WindowState = FormWindowState.Minimized

                MenuForm.WindowState = FormWindowState.Normal
                MenuForm.ShowMainMenu()
                Me.Hide()

            End If

            ' Runs on every resize once loaded, so the Hide above never leaves the helper hidden.
            Me.Show()
        End If
    End Sub

    Private Sub MenuBarFrm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Set first, so the resize from the next line already takes the loaded path.
        Me.IsFormLoaded = True
        Me.WindowState = FormWindowState.Minimized

        ' Posted, so that the menu form opens inside this dialog's modal loop, as on Windows, where
        ' Shown itself is posted; Mono raises Shown before its loop disables the other windows.
        BeginInvoke(New MethodInvoker(AddressOf MenuForm.Show))

    End Sub
End Class
