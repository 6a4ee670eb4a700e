' Stands in for the ComponentOne controls: the theme controller. It reads no theme files; each
' theme name picks a plain light or dark colour scheme.
Imports System.Runtime.CompilerServices

Namespace C1.Win.C1Themes
    ''' <summary>
    ''' Keeps the controls registered with SetTheme and recolours them, and their child controls,
    ''' whenever the application theme changes. "(default)" follows ApplicationTheme; "" and "(none)"
    ''' give each control back the colours it had before it was first themed.
    ''' </summary>
    Public Class C1ThemeController
        Inherits Component
        Implements ISupportInitialize

        ''' <summary>
        ''' The dark themes (white icons in src/Themes.vb). A theme's name is its old name or a prefix
        ''' followed by one of these, so a name is dark when it ends with one of them.
        ''' </summary>
        Private Shared ReadOnly DarkThemes As String() = {
            "Beige", "BeigeOne", "ExpressionDark", "ExpressionLight", "GreenHouse", "Black1", "HighContrast",
            "Dark2", "Dark3", "Dark5", "Dark6", "DarkSolar", "ShinyBlue", "Office2010Black", "Office2007Black", "VS2013Dark"}

        Private Shared ReadOnly LightScheme As New Scheme With {
            .Back = Color.FromArgb(240, 240, 240), .Fore = Color.FromArgb(30, 30, 30), .Window = Color.White, .WindowText = Color.Black}
        Private Shared ReadOnly DarkScheme As New Scheme With {
            .Back = Color.FromArgb(45, 45, 48), .Fore = Color.FromArgb(241, 241, 241), .Window = Color.FromArgb(30, 30, 30), .WindowText = Color.FromArgb(241, 241, 241)}

        Private Shared _applicationTheme As String = ""
        Private Shared ReadOnly Controllers As New List(Of WeakReference(Of C1ThemeController))
        Private Shared ReadOnly Originals As New ConditionalWeakTable(Of Control, ColorState)

        Private ReadOnly registered As New Dictionary(Of Control, String)
        Private initializing As Boolean

        Public Sub New()
            SyncLock Controllers
                Controllers.Add(New WeakReference(Of C1ThemeController)(Me))
            End SyncLock
        End Sub

        ''' <summary>The theme of every control registered as "(default)"; setting it recolours them all.</summary>
        Public Shared Property ApplicationTheme As String
            Get
                Return _applicationTheme
            End Get
            Set(value As String)
                _applicationTheme = If(value, "")
                Dim live As New List(Of C1ThemeController)
                SyncLock Controllers
                    Controllers.RemoveAll(Function(r)
                                              Dim c As C1ThemeController = Nothing
                                              If Not r.TryGetTarget(c) Then Return True
                                              live.Add(c)
                                              Return False
                                          End Function)
                End SyncLock
                For Each c In live
                    c.ApplyAll()
                Next
            End Set
        End Property

        ''' <summary>Registers a control under a theme name and colours it, unless the controller is still initializing.</summary>
        Public Sub SetTheme(control As Control, themeName As String)
            If control Is Nothing Then Return
            If Not registered.ContainsKey(control) Then
                AddHandler control.Disposed, Sub(s, e) registered.Remove(control)
            End If
            registered(control) = themeName
            If Not initializing Then Apply(control, themeName)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            initializing = False
            ApplyAll()
        End Sub

        Private Sub ApplyAll()
            If initializing Then Return
            For Each kv In registered.ToArray()
                Apply(kv.Key, kv.Value)
            Next
        End Sub

        Private Shared Sub Apply(control As Control, themeName As String)
            If control.IsDisposed Then Return
            Dim name = If(themeName = "(default)", _applicationTheme, themeName)
            Dim s As Scheme = Nothing
            If name <> "" AndAlso name <> "(none)" Then s = If(DarkThemes.Any(Function(d) name.EndsWith(d, StringComparison.OrdinalIgnoreCase)), DarkScheme, LightScheme)
            Recolour(control, s)
        End Sub

        ''' <summary>Colours a control and its children with a scheme, or restores their first colours when it is Nothing.</summary>
        Private Shared Sub Recolour(c As Control, s As Scheme)
            Dim st = Originals.GetValue(c, Function(x) ColorState.Capture(x))
            If s Is Nothing Then
                st.Restore(c)
            Else
                Dim isWindow = TypeOf c Is TextBoxBase OrElse TypeOf c Is ListBox OrElse TypeOf c Is ComboBox OrElse
                    TypeOf c Is UpDownBase OrElse TypeOf c Is ListView OrElse TypeOf c Is TreeView
                If st.Back <> Color.Transparent Then SetBack(c, If(isWindow, s.Window, s.Back))
                SetFore(c, If(isWindow, s.WindowText, s.Fore))
                Dim g = TryCast(c, DataGridView)
                If g IsNot Nothing Then
                    g.BackgroundColor = s.Window
                    g.DefaultCellStyle.BackColor = s.Window
                    g.DefaultCellStyle.ForeColor = s.WindowText
                    g.EnableHeadersVisualStyles = False
                    g.ColumnHeadersDefaultCellStyle.BackColor = s.Back
                    g.ColumnHeadersDefaultCellStyle.ForeColor = s.Fore
                    g.RowHeadersDefaultCellStyle.BackColor = s.Back
                    g.RowHeadersDefaultCellStyle.ForeColor = s.Fore
                End If
            End If
            For Each child As Control In c.Controls
                Recolour(child, s)
            Next
        End Sub

        ''' <summary>Sets and reads colours through ToolStrip's own properties, which Mono keeps apart from Control's.</summary>
        Private Shared Sub SetBack(c As Control, value As Color)
            Dim ts = TryCast(c, ToolStrip)
            If ts IsNot Nothing Then ts.BackColor = value Else c.BackColor = value
        End Sub

        Private Shared Sub SetFore(c As Control, value As Color)
            Dim ts = TryCast(c, ToolStrip)
            If ts IsNot Nothing Then ts.ForeColor = value Else c.ForeColor = value
        End Sub

        Private Shared Function GetBack(c As Control) As Color
            Dim ts = TryCast(c, ToolStrip)
            Return If(ts IsNot Nothing, ts.BackColor, c.BackColor)
        End Function

        Private Shared Function GetFore(c As Control) As Color
            Dim ts = TryCast(c, ToolStrip)
            Return If(ts IsNot Nothing, ts.ForeColor, c.ForeColor)
        End Function

        Private Class Scheme
            Public Back, Fore, Window, WindowText As Color
        End Class

        ''' <summary>The colours a control had before it was first themed; an inherited colour is restored by resetting it.</summary>
        Private Class ColorState
            Public Back, Fore As Color
            Public BackInherited, ForeInherited, VisualStyleBack, HeaderVisualStyles As Boolean
            Public GridBack, CellBack, CellFore, HeadBack, HeadFore, RowHeadBack, RowHeadFore As Color

            Public Shared Function Capture(c As Control) As ColorState
                Dim st As New ColorState With {.Back = GetBack(c), .Fore = GetFore(c)}
                st.BackInherited = c.Parent IsNot Nothing AndAlso st.Back = GetBack(c.Parent)
                st.ForeInherited = c.Parent IsNot Nothing AndAlso st.Fore = GetFore(c.Parent)
                Dim b = TryCast(c, ButtonBase)
                If b IsNot Nothing Then st.VisualStyleBack = b.UseVisualStyleBackColor
                Dim g = TryCast(c, DataGridView)
                If g IsNot Nothing Then
                    st.GridBack = g.BackgroundColor
                    st.CellBack = g.DefaultCellStyle.BackColor
                    st.CellFore = g.DefaultCellStyle.ForeColor
                    st.HeadBack = g.ColumnHeadersDefaultCellStyle.BackColor
                    st.HeadFore = g.ColumnHeadersDefaultCellStyle.ForeColor
                    st.RowHeadBack = g.RowHeadersDefaultCellStyle.BackColor
                    st.RowHeadFore = g.RowHeadersDefaultCellStyle.ForeColor
                    st.HeaderVisualStyles = g.EnableHeadersVisualStyles
                End If
                Return st
            End Function

            Public Sub Restore(c As Control)
                If BackInherited Then c.ResetBackColor() Else SetBack(c, Back)
                If ForeInherited Then c.ResetForeColor() Else SetFore(c, Fore)
                Dim b = TryCast(c, ButtonBase)
                If b IsNot Nothing AndAlso VisualStyleBack Then b.UseVisualStyleBackColor = True
                Dim g = TryCast(c, DataGridView)
                If g IsNot Nothing Then
                    g.BackgroundColor = GridBack
                    g.DefaultCellStyle.BackColor = CellBack
                    g.DefaultCellStyle.ForeColor = CellFore
                    g.ColumnHeadersDefaultCellStyle.BackColor = HeadBack
                    g.ColumnHeadersDefaultCellStyle.ForeColor = HeadFore
                    g.RowHeadersDefaultCellStyle.BackColor = RowHeadBack
                    g.RowHeadersDefaultCellStyle.ForeColor = RowHeadFore
                    g.EnableHeadersVisualStyles = HeaderVisualStyles
                End If
            End Sub
        End Class
    End Class
End Namespace
