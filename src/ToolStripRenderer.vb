' Provides three pieces of menu painting for WinForms strips. ToolStripRenderer draws a dark menu
' on top of the system renderer, with optional vertical gradients. MenuStripRenderer passes a new
' MenuStripColors to its base, and both read Themes.CurrentTheme in their constructors to pick
' dark or light colors. Because the theme is read only at construction, a later theme change does
' not recolor a renderer that already exists.
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms

Public Class ToolStripRenderer
   Inherits ToolStripSystemRenderer

   ''' <summary>
   ''' When True, backgrounds are drawn as gradients, and when False as flat fills; the
   ''' parameterless constructor leaves it False.
   ''' </summary>
   Private _GradientMenus As Boolean
   Public Property GradientMenus() As Boolean
      Get
         Return _GradientMenus
      End Get
      Set(ByVal value As Boolean)
         _GradientMenus = value
      End Set
   End Property

   Public Sub New()
   End Sub

   Public Sub New(UseGradientMenus As Boolean)
      GradientMenus = UseGradientMenus
   End Sub

   Protected Overrides Sub OnRenderSeparator(ByVal e As System.Windows.Forms.ToolStripSeparatorRenderEventArgs)

      Using LG As New LinearGradientBrush(Point.Empty, New Point(0, e.Item.Height), Color.Black, Color.White)
         e.Graphics.FillRectangle(LG, 0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height)
      End Using

   End Sub

   Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
      ' Selected items run from WhiteSmoke to RGB 25,25,25 with gradients on, or are plain
      ' WhiteSmoke with them off. Unselected items run from Gray to Black with gradients on, or
      ' are flat RGB 25,25,25 with them off.
      If e.Item.Selected Then
         Using LG As New LinearGradientBrush(Point.Empty, New Point(0, e.Item.Height), Color.WhiteSmoke, If(GradientMenus, Color.FromArgb(255, 25, 25, 25), Color.WhiteSmoke))
            e.Graphics.FillRectangle(LG, 0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height)
         End Using
      Else
         Using LG As New LinearGradientBrush(Point.Empty, New Point(0, e.Item.Height), If(GradientMenus, Color.Gray, Color.FromArgb(255, 25, 25, 25)), If(GradientMenus, Color.Black, Color.FromArgb(255, 25, 25, 25)))
            e.Graphics.FillRectangle(LG, 0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height)
         End Using
      End If
   End Sub

   Protected Overrides Sub OnRenderItemText(ByVal e As System.Windows.Forms.ToolStripItemTextRenderEventArgs)
      ' Text is left-aligned, vertically centered and kept on one line. Selected items in flat
      ' mode are drawn in DarkGray on the WhiteSmoke highlight, and every other case uses
      ' Gainsboro.
      Using sf As New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.NoWrap}
         If e.Item.Selected Then
            e.Graphics.DrawString(e.Text, e.TextFont, If(GradientMenus, Brushes.Gainsboro, Brushes.DarkGray), e.TextRectangle, sf)
         Else
            e.Graphics.DrawString(e.Text, e.TextFont, Brushes.Gainsboro, e.TextRectangle, sf)
         End If
      End Using
   End Sub

End Class

Public Class MenuStripColors
   Inherits ProfessionalColorTable

   Private BackColor As Color

   ''' <summary>
   ''' White-icon themes get RGB 60,60,60 and black-icon themes RGB 225,225,225, the same back
   ''' colors that MenuStripRenderer picks.
   ''' </summary>
   Public Sub New()
      If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then
         BackColor = Color.FromArgb(60, 60, 60)
      Else
         BackColor = Color.FromArgb(225, 225, 225)
      End If
   End Sub

   ''' <summary>
   ''' Every overridden entry returns the same back color, so the background, selection and borders
   ''' blend into one flat color.
   ''' </summary>
   Public Overrides ReadOnly Property ToolStripDropDownBackground() As System.Drawing.Color
      Get
         Return BackColor
      End Get
   End Property

   Public Overrides ReadOnly Property ToolStripContentPanelGradientBegin() As System.Drawing.Color
      Get
         Return BackColor
      End Get
   End Property

   Public Overrides ReadOnly Property ToolStripContentPanelGradientEnd() As System.Drawing.Color
      Get
         Return BackColor
      End Get
   End Property

   Public Overrides ReadOnly Property MenuItemSelected() As System.Drawing.Color
      Get
         Return BackColor
      End Get
   End Property

   Public Overrides ReadOnly Property MenuItemBorder() As System.Drawing.Color
      Get
         Return BackColor
      End Get
   End Property

   Public Overrides ReadOnly Property MenuItemSelectedGradientBegin() As System.Drawing.Color
      Get
         Return BackColor
      End Get
   End Property

   Public Overrides ReadOnly Property MenuItemSelectedGradientEnd() As System.Drawing.Color
      Get
         Return BackColor
      End Get
   End Property

   Public Overrides ReadOnly Property MenuBorder() As System.Drawing.Color
      Get
         Return BackColor
      End Get
   End Property

End Class

Public Class MenuStripRenderer
   Inherits ToolStripProfessionalRenderer

   Private BackColor As Color
   Private ForeColor As Color
   Private Highlight As Color
   Private Seperator As Color
   Private MarginColor As Color

   ''' <summary>
   ''' Dark themes get light text, a darker highlight and black separators. Light themes get black
   ''' text, a mid-gray highlight and light gray separators.
   ''' </summary>
   Public Sub New()
      MyBase.New(New MenuStripColors())
      MarginColor = Color.FromArgb(200, 45, 45)

      If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then
         BackColor = Color.FromArgb(60, 60, 60)
         ForeColor = Color.Snow
         Highlight = Color.FromArgb(25, 25, 25)
         Seperator = Color.Black
      Else
         BackColor = Color.FromArgb(225, 225, 225)
         ForeColor = Color.Black
         Highlight = Color.FromArgb(125, 125, 125)
         Seperator = Color.LightGray
      End If
   End Sub

   Protected Overrides Sub OnRenderMenuItemBackground(e As ToolStripItemRenderEventArgs)
      Dim bounds As New Rectangle(Point.Empty, e.Item.Size)
      If e.Item.Selected Then
         Using brush As New SolidBrush(Me.Highlight)
            e.Graphics.FillRectangle(brush, bounds)
         End Using
      Else
         Using brush As New SolidBrush(Me.BackColor)
            e.Graphics.FillRectangle(brush, bounds)
         End Using
      End If
   End Sub

   Protected Overrides Sub OnRenderArrow(e As ToolStripArrowRenderEventArgs)
      e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

      Dim location As New Point(e.ArrowRectangle.Location)
      Dim size As New Size(e.ArrowRectangle.Size)
      ' Y is replaced rather than offset. For an arrow rectangle 20 high, Y becomes CInt(15) -
      ' CInt(10) = 5 and the height becomes 12, so the chevron spans Y 5 to 17 while X keeps the
      ' rectangle's left edge.
      location.Y = CInt(size.Height * 0.75) - CInt(size.Height * 0.50)
      size.Height = CInt(size.Height * 0.6)

      Dim bounds As New Rectangle(location, size)

      Using pen = New Pen(Me.ForeColor, 2)

         e.Graphics.DrawLines(pen, New Point() {
                     New Point(bounds.Left, bounds.Top),
                     New Point(bounds.Right, CInt(bounds.Top + (bounds.Height / 2.0))),
                     New Point(bounds.Left, bounds.Top + bounds.Height)
                        })
      End Using
   End Sub

   Protected Overrides Sub OnRenderItemCheck(e As ToolStripItemImageRenderEventArgs)
      e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
      Dim bounds As Rectangle = New Rectangle(e.ImageRectangle.Location, e.ImageRectangle.Size)
      ' Trims 4 pixels from the left and right and 6 from the top and bottom, so a 16 by 16 box at
      ' 2,2 becomes 8 by 4 at 6,8.
      bounds.Inflate(-4, -6)
      Using pen = New Pen(Me.ForeColor, 2)
         ' For that 8 by 4 box, the tick runs from 6,10 (left edge at half height) to 9,12 (one
         ' third across the bottom) and up to 14,8 (top-right corner).
         e.Graphics.DrawLines(pen, New Point() {
                           New Point(bounds.Left, CInt(bounds.Bottom - (bounds.Height / 2.0))),
                           New Point(CInt(bounds.Left + (bounds.Width / 3.0)), bounds.Bottom),
                           New Point(bounds.Right, bounds.Top)
                           })
      End Using
   End Sub

   Protected Overrides Sub OnRenderImageMargin(e As ToolStripRenderEventArgs)
      Using bg As New SolidBrush(Me.BackColor)
         e.Graphics.FillRectangle(bg, e.AffectedBounds)
      End Using
   End Sub

   Protected Overrides Sub OnRenderItemText(e As ToolStripItemTextRenderEventArgs)
      ' Also sets the item's own ForeColor, so the color stays on the item after painting; the
      ' base class then draws the text.
      e.Item.ForeColor = Me.ForeColor
      e.TextColor = Me.ForeColor
      MyBase.OnRenderItemText(e)
   End Sub

   Protected Overrides Sub OnRenderSeparator(e As ToolStripSeparatorRenderEventArgs)
      Using linearGradientBrush As New LinearGradientBrush(Point.Empty, New Point(0, e.Item.Height), Seperator, Color.White)
         ' AndAlso binds tighter than OrElse, so these are two checks joined by Or. GetType Is
         ' compares exact types, so subclasses of either strip type take the Else branch; when a
         ' check margin shows, the line is inset 20 pixels from each side.
         If e.ToolStrip.GetType Is GetType(ContextMenuStrip) AndAlso CType(e.ToolStrip, ContextMenuStrip).ShowCheckMargin OrElse
         e.ToolStrip.GetType Is GetType(ToolStripDropDownMenu) AndAlso CType(e.ToolStrip, ToolStripDropDownMenu).ShowCheckMargin Then
            e.Graphics.FillRectangle(linearGradientBrush, 20, 0, e.Item.Bounds.Width - 40, 3)
         Else
            ' Only the top 3 pixels of a gradient that spans the full item height are painted, so
            ' the line stays close to the separator color.
            e.Graphics.FillRectangle(linearGradientBrush, 0, 0, e.Item.Bounds.Width - 0, 3)
         End If
      End Using
   End Sub

End Class
