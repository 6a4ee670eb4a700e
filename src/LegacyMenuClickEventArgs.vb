''' <summary>
''' Provide information about the selected menu item.
'''
''' Members:
''' itemNumber    - unique integer assigned to this menu item.
''' itemCaption   - text identifying the menu item.
''' itemKey       - registry key associated with menu item.
''' itemData      - integer value associated with menu item.
''' </summary>
Public Class LegacyMenuClickEventArgs
   Public Property itemNumber As Integer
   Public Property itemCaption As String
   Public Property itemKey As String
   Public Property itemData As Integer
   Public Property checkBox As Boolean
   Public Property radio As Boolean
   Public Property value As Boolean

   ''' <summary>
   ''' Constructor for LegacyMenuClickEventsArgs class.
   ''' </summary>
   Public Sub New(itemNumber As Integer, itemCaption As String, itemKey As String, itemData As Integer, checkBox As Boolean, radio As Boolean, value As Boolean)
      ' Every argument is stored as passed, with no validation. Uniqueness of itemNumber rests
      ' with whoever creates the event.
      Me.itemNumber = itemNumber
      Me.itemCaption = itemCaption
      Me.itemKey = itemKey
      Me.itemData = itemData
      Me.checkBox = checkBox
      Me.radio = radio
      Me.value = value
   End Sub
End Class
