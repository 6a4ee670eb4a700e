' Supplies a fixed light palette to a professional tool strip renderer: the drop-down and image
' margin are white, and the hover highlight and its border are both WhiteSmoke, so a selected item
' shows a faint fill with no visible outline.
Imports System.Drawing
Imports System.Windows.Forms

Public Class MenuColorRenderer
   Inherits ProfessionalColorTable

   Public Overrides ReadOnly Property MenuItemBorder() As System.Drawing.Color
      Get
         Return Color.WhiteSmoke
      End Get
   End Property

   Public Overrides ReadOnly Property MenuItemSelected() As System.Drawing.Color
      Get
         Return Color.WhiteSmoke
      End Get
   End Property

   Public Overrides ReadOnly Property ToolStripDropDownBackground() As System.Drawing.Color
      Get
         Return Color.White
      End Get
   End Property

   ''' <summary>
   ''' Begin, middle and end all return white, so the margin gradient becomes a flat strip that
   ''' matches the drop-down background.
   ''' </summary>
   Public Overrides ReadOnly Property ImageMarginGradientBegin() As System.Drawing.Color
      Get
         Return Color.White
      End Get
   End Property

   Public Overrides ReadOnly Property ImageMarginGradientMiddle() As System.Drawing.Color
      Get
         Return Color.White
      End Get
   End Property

   Public Overrides ReadOnly Property ImageMarginGradientEnd() As System.Drawing.Color
      Get
         Return Color.White
      End Get
   End Property

End Class
