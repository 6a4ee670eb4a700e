Imports System.ComponentModel

Namespace CYBELIO.Winforms.Controls

    ''' <summary>
    ''' A plain meter: fills FloodPercent of its length in FloodColor over its BackColor, starting
    ''' from the side StartPosition names (Bottom fills upwards, Left fills rightwards).
    ''' </summary>
    Public Class PrirodorSimpleProgressBar
        Inherits Control

        ''' <summary>
        ''' OnPaint maps Left, Right and Top to their own rectangles and sends every other value,
        ''' Bottom included, to its Case Else branch.
        ''' </summary>
        Public Enum LayoutPosition
            Left
            Right
            Top
            Bottom
        End Enum

        ''' <summary>
        ''' Kept between 0 and 100 by the FloodPercent setter; OnPaint and the Value getter read
        ''' this field directly.
        ''' </summary>
        Private _floodPercent As Short
        Private _floodColor As Color = Color.Blue
        ''' <summary>
        ''' The Maximum setter keeps this at 1 or more, so the division in the Value setter never
        ''' divides by zero. The default of 100 makes Value equal the percent.
        ''' </summary>
        Private _maximum As Long = 100
        Private _startPosition As LayoutPosition = LayoutPosition.Left

        Public Sub New()
            ' With UserPaint, OnPaint draws the whole control. ResizeRedraw repaints after each
            ' resize, so the fill is recomputed from the new ClientSize.
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        End Sub

        ''' <summary>The filled share, 0 to 100; values outside are clamped.</summary>
        <DefaultValue(GetType(Short), "0")>
        Public Property FloodPercent As Short
            Get
                Return _floodPercent
            End Get
            Set(value As Short)
                ' Out-of-range values are clamped, not rejected: 150 stores 100 and -5 stores 0.
                ' Invalidate then schedules a repaint.
                _floodPercent = CShort(Math.Max(0, Math.Min(100, CInt(value))))
                Invalidate()
            End Set
        End Property

        Public Property FloodColor As Color
            Get
                Return _floodColor
            End Get
            Set(value As Color)
                _floodColor = value
                Invalidate()
            End Set
        End Property

        Public Property StartPosition As LayoutPosition
            Get
                Return _startPosition
            End Get
            Set(value As LayoutPosition)
                _startPosition = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The value that fills the bar.</summary>
        Public Property Maximum As Long
            Get
                Return _maximum
            End Get
            Set(value As Long)
                ' Neither the stored percent nor the drawing changes here. Only what Value reports
                ' and accepts is rescaled, and no repaint is requested.
                _maximum = Math.Max(1, value)
            End Set
        End Property

        ''' <summary>The value out of Maximum; setting it sets FloodPercent.</summary>
        Public Property Value As Long
            Get
                ' The / operator gives a Double, and CLng rounds halves to even. With 37 percent
                ' and Maximum 250, 37 * 250 / 100 = 92.5, which becomes 92.
                Return CLng(_floodPercent * _maximum / 100)
            End Get
            Set(value As Long)
                ' Integer division truncates, so Value does not round-trip. Setting 92 with
                ' Maximum 250 gives 9200 \ 250 = 36 percent, and reading Value back gives 90.
                ' Negative values and values above Maximum clamp to 0 and 100.
                FloodPercent = CShort(Math.Max(0, Math.Min(100, value * 100 \ _maximum)))
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(BackColor)
            Dim w = ClientSize.Width, h = ClientSize.Height
            ' Truncating division: a 203-pixel-wide bar at 50 percent fills 101 pixels.
            Dim fw = w * _floodPercent \ 100, fh = h * _floodPercent \ 100
            Dim r As Rectangle
            Select Case _startPosition
                Case LayoutPosition.Left : r = New Rectangle(0, 0, fw, h)
                Case LayoutPosition.Right : r = New Rectangle(w - fw, 0, fw, h)
                Case LayoutPosition.Top : r = New Rectangle(0, 0, w, fh)
                ' The fill is anchored to the bottom edge, so its top is h - fh and it grows
                ' upward.
                Case Else : r = New Rectangle(0, h - fh, w, fh)
            End Select
            ' At 0 percent, or on a zero-sized control, the rectangle is empty and no brush is
            ' made.
            If r.Width > 0 AndAlso r.Height > 0 Then
                Using b As New SolidBrush(_floodColor)
                    e.Graphics.FillRectangle(b, r)
                End Using
            End If
            ' The base call comes after the fill, so Paint event handlers draw on top of it.
            MyBase.OnPaint(e)
        End Sub
    End Class
End Namespace
