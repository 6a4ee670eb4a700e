''' <summary>
''' Event data that carries one TrendsMenuItem in its ItemData property.
''' </summary>
Public Class TrendsMenuItemEventArgs : Inherits EventArgs
   Public Property ItemData As TrendsMenuItem
End Class
