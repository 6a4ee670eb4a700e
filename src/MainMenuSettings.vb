''' <summary>
''' Holds the main menu bar's display, fade, hide and notification options, all set once in the
''' constructor. Most values are read from the Trends/MenuSettings section through GetSettingDB,
''' whose string results are converted with CBool, CInt or CDbl, while widths, hide height and
''' animation flags are fixed in code. The remaining properties are runtime state that callers read
''' and write through IMainMenuSettings after construction; nothing in this class writes values back
''' to storage.
''' </summary>
Public NotInheritable Class MainMenuSettings
	Implements IMainMenuSettings

	Public Sub New()
		' Loading happens here, so every property already holds its value as soon as the object
		' exists.
		InitHideAndFadeSettings()
	End Sub

	Public Property AlwaysOnTop As Boolean Implements IMainMenuSettings.AlwaysOnTop

	Public Property BarPreferredWidthPercent As Integer Implements IMainMenuSettings.BarPreferredWidthPercent

	Public Property BarAbsoluteMinWidth As Integer Implements IMainMenuSettings.BarAbsoluteMinWidth

	Public Property DoFade As Boolean Implements IMainMenuSettings.DoFade

	Public Property FadeDelay As Integer Implements IMainMenuSettings.FadeDelay

	Public Property FadeIncrement As Double Implements IMainMenuSettings.FadeIncrement

	Public Property DoAnimateUnFade As Boolean Implements IMainMenuSettings.DoAnimateUnFade

	Public Property FadedOpacity As Double Implements IMainMenuSettings.FadedOpacity

	Public Property DoHide As Boolean Implements IMainMenuSettings.DoHide

	Public Property HideDelay As Integer Implements IMainMenuSettings.HideDelay

	Public Property HideIncrement As Integer Implements IMainMenuSettings.HideIncrement

	Public Property DoAnimateUnhide As Boolean Implements IMainMenuSettings.DoAnimateUnhide

	Public Property HideHeight As Integer Implements IMainMenuSettings.HideHeight

	Public Property UseGradientMenus As Boolean Implements IMainMenuSettings.UseGradientMenus

	''' <summary>
	''' This and the next three properties track runtime state; they are reset on each construction
	''' and never read from settings.
	''' </summary>
	Public Property IsAnyMenuOpen As Boolean Implements IMainMenuSettings.IsAnyMenuOpen

	Public Property MenuLastClosed As Date Implements IMainMenuSettings.MenuLastClosed

	Public Property MouseOnBar As Boolean Implements IMainMenuSettings.MouseOnBar

	Public Property MouseLastSeen As Date Implements IMainMenuSettings.MouseLastSeen

	Public Property NotificationFlash As Boolean Implements IMainMenuSettings.NotificationFlash

	Public Property NotificationIconColor As String Implements IMainMenuSettings.NotificationIconColor

	Public Property FlashIncrement As Integer Implements IMainMenuSettings.FlashIncrement

	Public Property NotificationSound As Boolean Implements IMainMenuSettings.NotificationSound

	#Region "Initialize Fade And Hide Properties"

	''' <summary>
	''' Each default is a string converted like a stored value, so DoFade defaults to CBool("False")
	''' and FadeDelay to CInt("15") = 15. A stored value that cannot be converted, such as "abc" for
	''' FadeDelay, makes the cast throw out of the constructor.
	''' </summary>
	Private Sub InitHideAndFadeSettings()
		AlwaysOnTop = CBool(GetSettingDB("Trends", "MenuSettings", "AlwaysOnTop", "True"))
		DoAnimateUnFade = False
		DoFade = CBool(GetSettingDB("Trends", "MenuSettings", "DoFade", "False"))
		FadeDelay = CInt(GetSettingDB("Trends", "MenuSettings", "FadeDelay", "15"))
		FadeIncrement = CDbl(GetSettingDB("Trends", "MenuSettings", "FadeIncrement", "5"))
		FadedOpacity = CDbl(GetSettingDB("Trends", "MenuSettings", "FadedOpacity", "85"))
		' Bar width values are fixed here and ignore stored settings.
		BarPreferredWidthPercent = 70
		BarAbsoluteMinWidth = 550
		DoHide = CBool(GetSettingDB("Trends", "MenuSettings", "DoHide", "False"))
		HideDelay = CInt(GetSettingDB("Trends", "MenuSettings", "HideDelay", "30"))
		HideIncrement = CInt(GetSettingDB("Trends", "MenuSettings", "HideIncrement", "2"))
		NotificationFlash = CBool(GetSettingDB("Trends", "MenuSettings", "NotificationFlash", "True"))
		NotificationIconColor = GetSettingDB("Trends", "MenuSettings", "NotificationIconColor", "Green")
		FlashIncrement = CInt(GetSettingDB("Trends", "MenuSettings", "FlashIncrement", "2"))
		NotificationSound = CBool(GetSettingDB("Trends", "MenuSettings", "NotificationSound", "False"))
		' Hide height and the animation and gradient flags are also fixed rather than read from
		' settings.
		HideHeight = 3
		DoAnimateUnhide = True
		UseGradientMenus = False
		IsAnyMenuOpen = False
		' Both timestamps start at construction time rather than the Date default.
		MenuLastClosed = Date.Now
		MouseLastSeen = Date.Now
		MouseOnBar = False
	End Sub
	#End Region
End Class
