' Stands in for the ComponentOne controls: the text box, a Windows Forms TextBox with a placeholder.
Namespace C1.Win.C1Input
    ''' <summary>
    ''' A TextBox that shows Placeholder in grey while it is empty. The placeholder hides when the box
    ''' takes the focus, unless FloatingPlaceHolderEnabled keeps it until the first character is typed.
    ''' </summary>
    Public Class C1TextBox
        Inherits TextBox
        Implements ISupportInitialize

        Private Const WM_PAINT As Integer = &HF
        Private _placeholder As String = ""
        Private _floating As Boolean
        Private initializing As Boolean

        Public Property Placeholder As String
            Get
                Return _placeholder
            End Get
            Set(value As String)
                _placeholder = If(value, "")
                Invalidate()
            End Set
        End Property

        Public Property FloatingPlaceHolderEnabled As Boolean
            Get
                Return _floating
            End Get
            Set(value As Boolean)
                _floating = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Kept as set; colours come from the theme controller.</summary>
        Public Property VisualStyle As VisualStyle = VisualStyle.UXTheme
        Public Property VisualStyleBaseStyle As VisualStyle = VisualStyle.UXTheme

        ''' <summary>True while the placeholder should be drawn.</summary>
        Private ReadOnly Property ShowsPlaceholder As Boolean
            Get
                Return Not initializing AndAlso TextLength = 0 AndAlso _placeholder <> "" AndAlso (_floating OrElse Not Focused)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            initializing = False
            Invalidate()
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            If m.Msg = WM_PAINT AndAlso ShowsPlaceholder AndAlso IsHandleCreated Then
                Using g = CreateGraphics()
                    TextRenderer.DrawText(g, _placeholder, Font, ClientRectangle, SystemColors.GrayText, BackColor,
                                          TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                End Using
            End If
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub
    End Class
End Namespace
