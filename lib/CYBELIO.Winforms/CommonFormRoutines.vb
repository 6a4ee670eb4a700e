Namespace CYBELIO.Winforms

    ''' <summary>A control with the bounds and font size it had when its form was designed.</summary>
    Public Class ControlItem
        Public Sub New(control As Control)
            Me.Control = control
            OriginalBounds = control.Bounds
            OriginalFontSize = control.Font.Size
        End Sub

        Public ReadOnly Property Control As Control
        Public ReadOnly Property OriginalBounds As Rectangle
        Public ReadOnly Property OriginalFontSize As Single
    End Class

    ''' <summary>Scales a form's controls with the form, from the sizes they were designed at.</summary>
    Public Module CommonFormRoutines

        ''' <summary>Records every control of the form, nested ones included, with its design-time bounds.</summary>
        Public Sub GetOriginalSizeControls(parent As Control, controls As List(Of ControlItem))
            For Each child As Control In parent.Controls
                controls.Add(New ControlItem(child))
                GetOriginalSizeControls(child, controls)
            Next
        End Sub

        ''' <summary>
        ''' Once the form is shown, shrinks it to the working area of its monitor when that is smaller
        ''' than the form's design size, and scales the controls to match.
        ''' </summary>
        Public Async Function ResizeFormToSmallerMonitorAsync(form As Form, originalFormSize As Rectangle, controls As List(Of ControlItem)) As Task
            Await Task.Yield()
            If form.IsDisposed Then Return
            Dim area = Screen.FromControl(form).WorkingArea
            If area.Width >= originalFormSize.Width AndAlso area.Height >= originalFormSize.Height Then Return
            Dim width = Math.Min(originalFormSize.Width, area.Width)
            Dim height = Math.Min(originalFormSize.Height, area.Height)
            form.Bounds = New Rectangle(area.X + (area.Width - width) \ 2, area.Y + (area.Height - height) \ 2, width, height)
            ResizeControls(form, originalFormSize, controls)
        End Function

        ''' <summary>
        ''' Scales the controls when a resize ends or the window is maximised or restored, rather than
        ''' on every step of a drag.
        ''' </summary>
        Public Sub EnableOptimizedResize(form As Form, originalFormSize As Rectangle, controls As List(Of ControlItem))
            Dim lastState = form.WindowState
            AddHandler form.ResizeEnd, Sub() ResizeControls(form, originalFormSize, controls)
            AddHandler form.SizeChanged,
                Sub()
                    If form.WindowState = lastState Then Return
                    lastState = form.WindowState
                    If lastState <> FormWindowState.Minimized Then ResizeControls(form, originalFormSize, controls)
                End Sub
        End Sub

        ''' <summary>Sets each control's bounds and font to its design values times the form's size ratio.</summary>
        Public Sub ResizeControls(form As Form, originalFormSize As Rectangle, controls As List(Of ControlItem))
            If originalFormSize.Width <= 0 OrElse originalFormSize.Height <= 0 Then Return
            Dim xRatio = form.Width / originalFormSize.Width
            Dim yRatio = form.Height / originalFormSize.Height
            Dim fontRatio = CSng(Math.Min(xRatio, yRatio))
            form.SuspendLayout()
            Try
                For Each item In controls
                    If item.Control.IsDisposed Then Continue For
                    Dim b = item.OriginalBounds
                    item.Control.Bounds = New Rectangle(CInt(b.X * xRatio), CInt(b.Y * yRatio), CInt(b.Width * xRatio), CInt(b.Height * yRatio))
                    Dim size = Math.Max(1.0F, item.OriginalFontSize * fontRatio)
                    If Math.Abs(item.Control.Font.Size - size) > 0.1F Then item.Control.Font = New Font(item.Control.Font.FontFamily, size, item.Control.Font.Style)
                Next
            Finally
                form.ResumeLayout()
            End Try
        End Sub
    End Module
End Namespace
