' Stands in for the ComponentOne controls: the split button and its drop-down items.
Namespace C1.Win.C1Input
    ''' <summary>
    ''' A button with an arrow part at its right edge. A click on the body raises Click; a click on
    ''' the arrow opens a drop-down of Items, and choosing one raises that item's Click.
    ''' </summary>
    Public Class C1SplitButton
        Inherits C1Button

        Private Const ArrowWidth As Integer = 18
        Private ReadOnly dropDown As New ContextMenuStrip()
        Private arrowPressed As Boolean

        Public Sub New()
            Padding = New Padding(0, 0, ArrowWidth, 0)
        End Sub

        Public ReadOnly Property Items As ToolStripItemCollection
            Get
                Return dropDown.Items
            End Get
        End Property

        ''' <summary>Opens the list of items below the button.</summary>
        Public Sub ShowDropDown()
            dropDown.Font = Font
            dropDown.Show(Me, New Point(0, Height))
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            arrowPressed = e.Button = MouseButtons.Left AndAlso e.X >= Width - ArrowWidth
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            If arrowPressed Then
                arrowPressed = False
                ShowDropDown()
            Else
                MyBase.OnClick(e)
            End If
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.Down AndAlso e.Alt Then
                ShowDropDown()
                e.Handled = True
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim x = Width - ArrowWidth
            Using p As New Pen(ForeColor), b As New SolidBrush(ForeColor)
                e.Graphics.DrawLine(p, x, 4, x, Height - 5)
                Dim cx = x + ArrowWidth \ 2, cy = Height \ 2
                e.Graphics.FillPolygon(b, {New Point(cx - 4, cy - 2), New Point(cx + 4, cy - 2), New Point(cx, cy + 2)})
            End Using
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then dropDown.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>An entry of a C1SplitButton's drop-down; its Click is raised when it is chosen.</summary>
    Public Class DropDownItem
        Inherits ToolStripMenuItem
    End Class
End Namespace
