''' <summary>
''' Declares only read-write properties, with no methods: Boolean switches, Integer and Double
''' amounts, two DateTime values and one String for the notification icon color. Nothing here sets
''' defaults or checks ranges, so any of those belongs to the implementing class.
''' </summary>
Public Interface IMainMenuSettings
    Property AlwaysOnTop As Boolean
    Property BarAbsoluteMinWidth As Integer
    Property BarPreferredWidthPercent As Integer
    Property DoAnimateUnFade As Boolean
    Property DoAnimateUnhide As Boolean
    Property DoFade As Boolean
    Property DoHide As Boolean
    Property FadeDelay As Integer
    Property FadedOpacity As Double
    Property FadeIncrement As Double
    Property HideDelay As Integer
    Property HideHeight As Integer
    Property HideIncrement As Integer
    Property IsAnyMenuOpen As Boolean
    Property MenuLastClosed As DateTime
    Property MouseLastSeen As DateTime
    Property NotificationFlash As Boolean
    Property NotificationIconColor As String
    Property FlashIncrement As Integer
    Property NotificationSound As Boolean
    Property MouseOnBar As Boolean
    Property UseGradientMenus As Boolean
End Interface
