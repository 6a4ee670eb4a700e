Imports System.Runtime.CompilerServices

Namespace CYBELIO.Trends.Utils
    Public Module Extensions
        ''' <summary>Runs the action on the control's thread, directly when already there (or no handle exists yet).</summary>
        <Extension()>
        Public Sub InvokeIfRequired(control As Control, action As MethodInvoker)
            If control.IsHandleCreated AndAlso control.InvokeRequired Then
                control.Invoke(action)
            Else
                action()
            End If
        End Sub

        ''' <summary>True when value equals one of candidates. Not an extension: called unqualified inside a
        ''' form it would otherwise bind to Me.</summary>
        Public Function EqualsAny(Of T)(value As T, ParamArray candidates As T()) As Boolean
            Return candidates.Contains(value)
        End Function
    End Module
End Namespace
