' Sets the theme-dependent icons and text colours of the menu bar buttons and notification items,
' rebuilds the main context menu, and shows the top menu and the notification menu. setTheme picks
' a white or grey/black image set from the current theme's icon colour, then rebuilds
' MainContextMenuStrip with MenuItemClick as its click handler. ShowMainMenu starts a background
' task that awaits ConfigureAndShowMenuAsync. That method runs ConfigureAndShowMenu on the UI
' thread through btnMain. ShowSystemMenu opens the notification button's context menu just below
' the button.
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Business.Requisitions
Imports CYBELIO.Trends.Common
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Utils
Imports CYBELIO.Trends.Utils.WinApi
Imports Autofac
Imports C1.Win.C1Command
Imports TrendsBar.BarMenuBuilder
Imports DockStyle = System.Windows.Forms.DockStyle
Imports Help = System.Windows.Forms.Help

Partial Friend Class MainMenuFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a menu permission item to an integer level.
    ''' </summary>
    Private Delegate Function ItemLevelSelector(item As TrendsGlobals.GlobalVars.TrendsMenuPermissionItem) As Integer

    'see the discussion about C1 Themes here - https://www.grapecity.com/forums/large-icons-in-c1menu-without-affecting-themes
    'This routine should be called when ThemeChangedEvent is fired, and when the form loads. It will set the icons to white or Black (depending on the theme)
    Private Async Sub setTheme()

        Try
            'two icon versions so it renders the same on both themes
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then
                ' The crown image replaces the bell when the user ID equals 32 or the logged-in-as
                ' flag is set. Both operands of Or are always evaluated.
                If TrendsGlobals.GlobalVars.UserID = 32 Or TrendsGlobals.GlobalVars.CYBELIOLoggedInAsUser Then
                    Me.btnNotificationButton.Image = Global.MainMenu.My.Resources.Resources.user_crown_sharp_thin_White
                Else
                    Me.btnNotificationButton.Image = Global.MainMenu.My.Resources.Resources.Bell_White_Outline_32x
                End If
                Me.btnScrollLeft.Image = Global.MainMenu.My.Resources.Resources.Back_16pxWhite
                Me.btnScrollRight.Image = Global.MainMenu.My.Resources.Resources.Forward_16pxWhite
                Me.mnuArchiveNotify.Image = Global.MainMenu.My.Resources.Resources.About_2_white
                Me.mnuPendAppr.Image = Global.MainMenu.My.Resources.Resources.About_2_white
                Me.mnuPendRev.Image = Global.MainMenu.My.Resources.Resources.About_2_white
                Me.mnuReqAppr.Image = Global.MainMenu.My.Resources.Resources.About_2_white
                Me.mnuReqRej.Image = Global.MainMenu.My.Resources.Resources.About_2_white
                Me.btnMain.ForeColor = Color.White
                Me.btnNotificationButton.ForeColor = Color.White
                Me.btnScrollLeft.ForeColor = Color.White
                Me.btnScrollRight.ForeColor = Color.White
            Else
                If TrendsGlobals.GlobalVars.UserID = 32 Or TrendsGlobals.GlobalVars.CYBELIOLoggedInAsUser Then
                    Me.btnNotificationButton.Image = Global.MainMenu.My.Resources.Resources.user_crown_sharp_thin_Grey
                Else
                    Me.btnNotificationButton.Image = Global.MainMenu.My.Resources.Resources.Bell_Grey_Outline_32x
                End If
                Me.btnScrollLeft.Image = Global.MainMenu.My.Resources.Resources.Back_16pxGrey
                Me.btnScrollRight.Image = Global.MainMenu.My.Resources.Resources.Forward_16pxGrey
                Me.btnMain.ForeColor = Color.Black
                Me.btnNotificationButton.ForeColor = Color.Black
                Me.btnScrollLeft.ForeColor = Color.Black
                Me.btnScrollRight.ForeColor = Color.Black
                Me.mnuArchiveNotify.Image = Global.MainMenu.My.Resources.Resources.About_Black
                Me.mnuPendAppr.Image = Global.MainMenu.My.Resources.Resources.About_Black
                Me.mnuPendRev.Image = Global.MainMenu.My.Resources.Resources.About_Black
                Me.mnuReqAppr.Image = Global.MainMenu.My.Resources.Resources.About_Black
                Me.mnuReqRej.Image = Global.MainMenu.My.Resources.Resources.About_Black
            End If

            ' The menu is rebuilt on each call, so a theme change also produces a fresh context
            ' menu wired to MenuItemClick. The notification menu also gets a new renderer each
            ' time.
            MainContextMenuStrip = MenuBuilder.GetTrendsMenu(New EventHandler(AddressOf MenuItemClick), Nothing)
            NotificationCTXMnu.Renderer = New MenuStripRenderer

        Catch ex As Exception
            ' Failures while swapping images or building the menu are only logged, so the form
            ' keeps any images already assigned.
            logger.Here().Error(ex.Message)
        End Try
    End Sub

    Private Async Function ConfigureAndShowMenuAsync() As Task
        Try
            ' Ensure UI updates occur on the main thread
            Await Task.Delay(1)
            ' When called through ShowMainMenu, this code resumes on a thread-pool thread after
            ' the await. InvokeRequired is then true, and the work is marshalled to the thread
            ' that owns btnMain.
            If Me.btnMain.InvokeRequired Then
                ' Invoke blocks the pool thread until ConfigureAndShowMenu finishes on the UI
                ' thread.
                Me.btnMain.Invoke(New MethodInvoker(AddressOf ConfigureAndShowMenu))
            Else
                ConfigureAndShowMenu()
            End If

        Catch ex As Exception

        End Try
    End Function

    Friend Async Sub ShowSystemMenu()
        Try
            btnNotificationButton.ContextMenuStrip.Top = btnNotificationButton.Top + btnNotificationButton.Height
            btnNotificationButton.ContextMenuStrip.Left = 0
            btnNotificationButton.ContextMenuStrip.Height = 500
            ' The point is relative to the button, so (0, Height) puts the menu's top-left corner
            ' at the button's bottom-left corner.
            btnNotificationButton.ContextMenuStrip.Show(btnNotificationButton, New Point(0, btnNotificationButton.Height))
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub ShowMainMenu()
        ' The task is not awaited, so ShowMainMenu returns before the top menu buttons are
        ' configured.
        Task.Run(Async Function()

                     'Show Top Menu Buttons
                     Await ConfigureAndShowMenuAsync()

                 End Function)
    End Sub


End Class
