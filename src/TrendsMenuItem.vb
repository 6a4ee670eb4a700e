Imports System.ComponentModel

Public Class TrendsMenuItems
    Public Property Items As List(Of TrendsMenuItem) = New List(Of TrendsMenuItem)

    ''' <summary>
    ''' Builds the items in list order, so separators and entries appear exactly where they were
    ''' added. An item whose Text is "-" becomes a ToolStripSeparator. Every other item becomes a
    ''' ToolStripMenuItem that carries only its caption, so the returned array is flat.
    ''' </summary>
    Public Function ToToolStripMenuItems() As ToolStripItem()
        Dim menuItems As New List(Of ToolStripItem)
        For Each item In Items
            If item.Text = "-" Then
                menuItems.Add(New ToolStripSeparator)
            Else
                Dim menuItem As New ToolStripMenuItem(item.Text)
                menuItems.Add(menuItem)

            End If
        Next

        Return menuItems.ToArray
    End Function

    ''' <summary>
    ''' Appends one TrendsMenuItem built from the caption, item data, key, parent index, icon size,
    ''' icon key and checkbox flag. It returns the new item's zero-based position, for example 2
    ''' when two items were already in the list.
    ''' </summary>
    Public Function AddItem(ByVal sCaption As String,
                                  ByVal lItemData As Integer,
                                  ByVal sKey As String,
                                  Optional lParentIndex As Integer = 0,
                                  Optional lIconSize As Integer = 0,
                                  Optional lIconKey As String = Nothing,
                                  Optional bCheckBox As Boolean = False,
                                  Optional bRadioButtion As Boolean = Nothing,
                                  Optional bValue As Boolean = Nothing,
                                  Optional bGroup As Integer = Nothing,
                                  Optional bEnabled As Boolean = Nothing,
                                  Optional CallBack As Action = Nothing) As Integer

        Items.Add(New TrendsMenuItem With {.Text = sCaption, .NumericKey = lItemData, .Code = sKey, .ParentIndex = lParentIndex, .IconSize = lIconSize, .IconKey = lIconKey, .CheckBox = bCheckBox})
        Return Items.Count - 1

    End Function

End Class



''' <summary>
''' DefaultProperty tells designers and property grids to treat Text as the item's default property.
''' </summary>
<DefaultProperty("Text")>
Public Class TrendsMenuItem
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies each argument onto the matching property. NetModuleStartupForm is read-only, so it is
    ''' assigned through its backing field, and it is an empty string when omitted.
    ''' </summary>
    Public Sub New(ByVal Text As String, ByVal Code As String, ByVal ParentCode As String, ByVal ParentIndex As Integer, ByVal NumericKey As Integer, ByVal Order As Integer, ByVal CheckBox As Boolean, ByVal IconKey As String, ByVal IconSize As Integer, ByVal ActionType As Integer, ByVal ActionNameOne As String, ByVal ActionNameTwo As String, ByVal ActionNameThree As String, Optional ByVal NetModuleStartupForm As String = "")
        Me.Text = Text
        Me.Code = Code
        Me.ParentCode = ParentCode
        Me.ParentIndex = ParentIndex
        Me.NumericKey = NumericKey
        Me.Order = Order
        Me.CheckBox = CheckBox
        Me.IconKey = IconKey
        Me.IconSize = IconSize
        Me.ActionType = ActionType
        Me.ActionNameOne = ActionNameOne
        Me.ActionNameTwo = ActionNameTwo
        Me.ActionNameThree = ActionNameThree
        _NetModuleStartupForm = NetModuleStartupForm
    End Sub
    ''' <summary>
    ''' Writes the fields in the same order as the full constructor's parameters, each followed by a
    ''' tab, so the result ends with a trailing tab. CheckBox appears as True or False.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim res As New Text.StringBuilder
        res.Append(Text & vbTab)
        res.Append(Code & vbTab)
        res.Append(ParentCode & vbTab)
        res.Append(ParentIndex & vbTab)
        res.Append(NumericKey & vbTab)
        res.Append(Order & vbTab)
        res.Append(CheckBox & vbTab)
        res.Append(IconKey & vbTab)
        res.Append(IconSize & vbTab)
        res.Append(ActionType & vbTab)
        res.Append(ActionNameOne & vbTab)
        res.Append(ActionNameTwo & vbTab)
        res.Append(ActionNameThree & vbTab)
        res.Append(NetModuleStartupForm & vbTab)
        Return res.ToString
    End Function

    ''' <summary>
    ''' Produces one line of Visual Basic source that rebuilds this item through the 14-argument
    ''' constructor, in the same argument order. Text values are wrapped in double quotes, while
    ''' numbers and the Boolean are written bare. For example, "items" with Text "File" yields
    ''' items.Add(New TrendsMenuItem("File", ...)).
    ''' </summary>
    Public Function ToConstructorString(ByVal collectionName As String) As String
        Dim res As New Text.StringBuilder
        res.Append(String.Format("{0}.Add(New TrendsMenuItem(""{1}"", ""{2}"", ""{3}"", {4}, {5}, {6}, {7}, ""{8}"", {9}, {10}, ""{11}"", ""{12}"", ""{13}"", ""{14}""))",
                                 collectionName, Text, Code, ParentCode, ParentIndex, NumericKey, Order, CheckBox,
                                 IconKey, IconSize, ActionType, ActionNameOne, ActionNameTwo, ActionNameThree, NetModuleStartupForm))
        Return res.ToString
    End Function

    Public Property CheckBox As Boolean
    Public Property NumericKey As Integer
    Public Property Code As String
    Public Property ParentIndex As Integer
    Public Property IconSize As Integer
    Public Property IconKey As String
    Public Property Text As String
    Public Property ParentCode As String

    Public Property Order As Integer
    Public Property ActionNameOne As String
    Public Property ActionType As Integer
    Public Property ActionNameTwo As String
    Public Property ActionNameThree As String
    ''' <summary>
    ''' Set only by the full constructor; the parameterless constructor leaves it Nothing.
    ''' </summary>
    Public ReadOnly Property NetModuleStartupForm As String
    ''' <summary>
    ''' No constructor sets HWnd, and neither ToString nor ToConstructorString includes it.
    ''' </summary>
    Public Property HWnd As Integer

End Class
