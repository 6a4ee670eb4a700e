' Stands in for the ComponentOne controls: the button, a Windows Forms Button.
Namespace C1.Win.C1Input
    ''' <summary>A Button whose VisualStyle picks its drawing: the system look for UXTheme, flat otherwise.</summary>
    Public Class C1Button
        Inherits Button
        Implements ISupportInitialize

        Private _visualStyle As VisualStyle = VisualStyle.UXTheme
        Private _baseStyle As VisualStyle = VisualStyle.UXTheme
        Private initializing As Boolean

        Public Property VisualStyle As VisualStyle
            Get
                Return _visualStyle
            End Get
            Set(value As VisualStyle)
                _visualStyle = value
                ApplyVisualStyle()
            End Set
        End Property

        ''' <summary>The style used where VisualStyle is Custom.</summary>
        Public Property VisualStyleBaseStyle As VisualStyle
            Get
                Return _baseStyle
            End Get
            Set(value As VisualStyle)
                _baseStyle = value
                ApplyVisualStyle()
            End Set
        End Property

        ''' <summary>Kept as set; the text colour comes from ForeColor, which the theme controller sets.</summary>
        Public Property UseVisualStyleForeColor As Boolean

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            initializing = False
            ApplyVisualStyle()
        End Sub

        Private Sub ApplyVisualStyle()
            If initializing Then Return
            Dim style = If(_visualStyle = VisualStyle.Custom, _baseStyle, _visualStyle)
            FlatStyle = If(style = VisualStyle.UXTheme, FlatStyle.Standard, FlatStyle.Flat)
        End Sub
    End Class
End Namespace
