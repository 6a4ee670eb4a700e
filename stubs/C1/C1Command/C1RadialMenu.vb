' Stands in for the ComponentOne controls: the radial menu, shown as a context menu.
Namespace C1.Win.C1Command
    ''' <summary>A pop-up menu of RadialMenuItem entries, built on ContextMenuStrip.</summary>
    Public Class C1RadialMenu
        Inherits ContextMenuStrip
    End Class

    ''' <summary>An entry of a C1RadialMenu.</summary>
    Public Class RadialMenuItem
        Inherits ToolStripMenuItem
    End Class
End Namespace
