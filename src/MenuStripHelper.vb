' Flattens a context menu into one list of menu items at every depth, with parents listed before
' their children in a depth-first walk; a class-level list collects results during the walk and is
' replaced by a new list on each call.
Imports System.Windows.Forms

Public Class MenuStripHelper
    Implements IDisposable

    Private toolStripItems As List(Of ToolStripMenuItem) = Nothing

    Public Function GetAllToolStripMenuItems(ByVal mnuStrip As ContextMenuStrip) As List(Of ToolStripMenuItem)

        toolStripItems = New List(Of ToolStripMenuItem)
        ' Separators are skipped, and each other top-level item is handed to the recursive walk as
        ' a menu item.
        For Each item As ToolStripItem In mnuStrip.Items

            If TypeOf item Is ToolStripSeparator Then Continue For

            GetAllSubMenuStripItems(item)

        Next

        Return toolStripItems
    End Function

    ''' <summary>
    ''' For File with children Open and Save, the list receives File, Open, Save in that order.
    ''' </summary>
    Private Sub GetAllSubMenuStripItems(ByVal mnuItem As ToolStripMenuItem)
        toolStripItems.Add(mnuItem)
        If mnuItem.HasDropDownItems Then
            For Each item As ToolStripItem In mnuItem.DropDownItems

                If TypeOf item Is ToolStripMenuItem Then
                    GetAllSubMenuStripItems(CType(item, ToolStripMenuItem))
                End If

            Next

        End If
    End Sub

    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
