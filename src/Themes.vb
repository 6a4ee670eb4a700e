' Keeps the catalogue of UI themes and resolves the active one from GlobalVars.ThemeName,
' accepting either a theme's current name or its older name. The list is built on first access and
' then reused, while CurrentTheme caches the matched theme with both of its names and looks again
' only when the global name matches neither. A successful lookup writes the current name back to
' settings and sets GlobalVars.ThemeDarkLight from the theme's icon color. If nothing is cached
' after a lookup, the getter falls back to CybelioMacBlue and persists that choice.
Imports System.ComponentModel
Imports CYBELIO.Trends.Data

#Disable Warning IDE1006 ' Naming Styles
<DefaultProperty("AvailableThemes")>
Public Module Themes
   ''' <summary>
   ''' Converts old theme names to new ones and vice-versa.
   ''' Just keeps things tidy in other modules. (Convenience)
   ''' </summary>


   Private _AvailableThemes As List(Of Theme)
   ''' <summary>
   ''' The cached theme and the two names it was resolved under; the getter checks
   ''' GlobalVars.ThemeName against both names to decide whether the cache still holds.
   ''' </summary>
   Private _CurrentTheme As Theme
   Private _CurrentThemeName As String = ""
   Private _CurrentOldThemeName As String = ""

   Public Property CurrentTheme As Theme
      Get
         Try
            ' And binds tighter than OrElse, so a lookup runs when nothing is cached or when the
            ' global name differs from both cached names. With CybelioMacBlue cached, a global
            ' name of "macBlue" reuses the cache, while "CybelioOrange" starts a lookup.
            If _CurrentTheme Is Nothing OrElse _CurrentThemeName <> GlobalVars.ThemeName And GlobalVars.ThemeName <> _CurrentOldThemeName Then
               ' First throws when no theme matches, so an unknown name jumps to the Catch block
               ' and leaves any earlier cached theme in place.
               Dim T = AvailableThemes.Where(Function(x) x.ThemeName = GlobalVars.ThemeName Or x.OldThemeName = GlobalVars.ThemeName).First()
               If T IsNot Nothing Then
                  _CurrentTheme = T
                  _CurrentThemeName = T.ThemeName
                  _CurrentOldThemeName = T.OldThemeName
                  ' Always saves the current name, so a setting that held an old name is
                  ' rewritten. For example, "macBlue" is saved back as "CybelioMacBlue".
                  SaveSettingDB("Trends", "Settings", "ThemeName", T.ThemeName)
               Else
                  _CurrentTheme = Nothing
                  _CurrentThemeName = ""
               End If
               ' Themes with black icons count as light and those with white icons as dark; the
               ' flag is set only on this lookup path, not by the fallback below.
               If T.IconColor = ThemeIconColor.Black Then
                  GlobalVars.ThemeDarkLight = "Light"
               Else
                  GlobalVars.ThemeDarkLight = "Dark"
               End If
            End If
         Catch ex As Exception
            ' Lookup failures are only written to the console, and the getter still goes on to
            ' return a theme.
            Console.WriteLine(ex.Message)
         End Try

         ' Reached with nothing cached only when no lookup has ever succeeded; the default name is
         ' pushed into GlobalVars and settings, so later reads match it directly.
         If _CurrentTheme Is Nothing Then
            _CurrentTheme = AvailableThemes.Where(Function(x) x.ThemeName = "CybelioMacBlue").First()
            GlobalVars.ThemeName = "CybelioMacBlue"
            SaveSettingDB("Trends", "Settings", "ThemeName", GlobalVars.ThemeName)
         End If

         Return _CurrentTheme
      End Get
      Set(value As Theme)
         ' Replaces only the cached theme and leaves the cached names and GlobalVars.ThemeName as
         ' they were, so the next read keeps this value only while the global name still equals
         ' one of the cached names.
         _CurrentTheme = value
      End Set
   End Property


   Public ReadOnly Property AvailableThemes As List(Of Theme)
      Get
         ' Built on the first read and then reused, so every caller shares one list instance.
         If _AvailableThemes Is Nothing Then
            _AvailableThemes = GetThemes()
         End If

         Return _AvailableThemes
      End Get
   End Property


   ''' <summary>
   ''' Each entry pairs the saved name with the older name it replaces, the label users see and the
   ''' icon color. The result is sorted by DisplayName, so list order is display order, not the
   ''' order written here.
   ''' </summary>
   Private Function GetThemes() As List(Of Theme)
      Dim Themes As New List(Of Theme)

      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "(none)", .OldThemeName = "", .DisplayName = "(none)"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.White, .ThemeName = "CybelioBeige", .OldThemeName = "BeigeOne", .DisplayName = "Latte"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.White, .ThemeName = "CybelioExpressionDark", .OldThemeName = "ExpressionDark", .DisplayName = "Expression (Dark)"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.White, .ThemeName = "CybelioExpressionLight", .OldThemeName = "ExpressionLight", .DisplayName = "Expression (Light)"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.White, .ThemeName = "CybelioGreenHouse", .OldThemeName = "GreenHouse", .DisplayName = "Sea Green"})

      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioMacBlue", .OldThemeName = "macBlue", .DisplayName = "Mac Blue"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioSilver", .OldThemeName = "macSilver", .DisplayName = "Mac Silver"})

      Themes.Add(New Theme With {.IconColor = ThemeIconColor.White, .ThemeName = "CybelioBlack1", .OldThemeName = "Black1", .DisplayName = "Black Olive"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioWhite1", .OldThemeName = "White1", .DisplayName = "White"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioDarkGray1", .OldThemeName = "DarkGray1", .DisplayName = "Light Gray"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioDarkGray2", .OldThemeName = "DarkGray2", .DisplayName = "Platinum"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioGray", .OldThemeName = "Office2013Gray", .DisplayName = "Anti-Flash White"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.White, .ThemeName = "CybelioHighContrast", .OldThemeName = "HighContrast", .DisplayName = "High Contrast"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioLightGray", .OldThemeName = "Office2013LightGray", .DisplayName = "Bright Gray"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioWhite2", .OldThemeName = "White2", .DisplayName = "Snow Day"})

      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioBarbie", .OldThemeName = "Office2010Barbie", .DisplayName = "Light Orchid Magenta"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.White, .ThemeName = "CybelioDark5", .OldThemeName = "Office2010Black", .DisplayName = "Old Silver"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioBlue", .OldThemeName = "Office2010Blue", .DisplayName = "Pastel Sky Blue"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioGreen", .OldThemeName = "Office2010Gray", .DisplayName = "Grayish Lime"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioRed1", .OldThemeName = "Office2010Red", .DisplayName = "Rose Fog"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioSilver2", .OldThemeName = "Office2010Silver", .DisplayName = "Porcelain"})

      Themes.Add(New Theme With {.IconColor = ThemeIconColor.White, .ThemeName = "CybelioDark6", .OldThemeName = "Office2007Black", .DisplayName = "Granite Gray"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioBlue3", .OldThemeName = "Office2007Blue", .DisplayName = "Lavender Blue"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioSilver3", .OldThemeName = "Office2007Silver", .DisplayName = "Athenian Gray"})

      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioOrange", .OldThemeName = "Orange", .DisplayName = "Orange"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.White, .ThemeName = "CybelioShinyBlue", .OldThemeName = "ShinyBlue", .DisplayName = "Blueberry"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioViolette", .OldThemeName = "Violette", .DisplayName = "Picton Blue"})

      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioBlue6", .OldThemeName = "VS2013Blue", .DisplayName = "Blue-Gray"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.White, .ThemeName = "CybelioDark2", .OldThemeName = "VS2013Dark", .DisplayName = "Shadow"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.White, .ThemeName = "CybelioDarkSolar", .OldThemeName = "DarkSolar", .DisplayName = "Dark Solar"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioGreen2", .OldThemeName = "vs2013Green", .DisplayName = "Green Tea"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioLight", .OldThemeName = "VS2013Light", .DisplayName = "Quicksilver"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioPurple", .OldThemeName = "VS2013Purple", .DisplayName = "Relaxed Lavender"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioRed2", .OldThemeName = "vs2013Red", .DisplayName = "Guardsman Red"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioTan", .OldThemeName = "VS2013Tan", .DisplayName = "Bone"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.White, .ThemeName = "CybelioDark3", .OldThemeName = "Dark3", .DisplayName = "Onyx"})

      ' These two have no older name to migrate from; their OldThemeName is left as Nothing.
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioYellow", .DisplayName = "Limoncello"})
      Themes.Add(New Theme With {.IconColor = ThemeIconColor.Black, .ThemeName = "CybelioRainerOrange", .DisplayName = "Tangerine Yellow"})


      Return Themes.OrderBy(Function(x) x.DisplayName).ToList()
   End Function

   ''' <summary>
   ''' The CurrentTheme getter and the menu color classes use this value to choose between light and
   ''' dark colors.
   ''' </summary>
   Public Enum ThemeIconColor
      Black
      White
   End Enum


   ''' <summary>
   ''' One catalogue entry: ThemeName is the value saved to settings, OldThemeName is also accepted
   ''' when reading, and DisplayName is shown to users and sets the sort order.
   ''' </summary>
   Public Class Theme
      Public Property DisplayName As String
      Public Property IconColor As ThemeIconColor
      Public Property ThemeName As String
      Public Property OldThemeName As String
   End Class

End Module
