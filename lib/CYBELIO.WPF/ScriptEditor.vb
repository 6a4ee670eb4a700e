Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace CYBELIO.WPF

    ''' <summary>
    ''' The SQL tool's script editor, a WPF control built in code: a plain text box in a monospaced
    ''' font. F5 raises Execute; Ctrl+Space completes the word before the caret from TableNames, or
    ''' after "table." from that table's TableFields.
    ''' </summary>
    Public Class ScriptEditor
        Inherits UserControl

        Private ReadOnly editor As New TextBox With {
            .AcceptsReturn = True, .AcceptsTab = True, .TextWrapping = TextWrapping.NoWrap,
            .FontFamily = New Media.FontFamily("Consolas, Courier New"), .FontSize = 13,
            .VerticalScrollBarVisibility = ScrollBarVisibility.Auto, .HorizontalScrollBarVisibility = ScrollBarVisibility.Auto}
        Private contentLoaded As Boolean

        ''' <summary>Raised when the user asks to run the script (F5).</summary>
        Public Event Execute()

        Public Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>Puts the text box in the control and hooks its keys; runs once.</summary>
        Public Sub InitializeComponent()
            If contentLoaded Then Return
            contentLoaded = True
            MyBase.Content = editor
            AddHandler editor.PreviewKeyDown, AddressOf Editor_PreviewKeyDown
        End Sub

        ''' <summary>The text box that holds the script.</summary>
        Public Shadows ReadOnly Property Content As TextBox
            Get
                Return editor
            End Get
        End Property

        Public Property SelectionStart As Integer
            Get
                Return editor.SelectionStart
            End Get
            Set(value As Integer)
                editor.SelectionStart = value
            End Set
        End Property

        Public Property SelectionLength As Integer
            Get
                Return editor.SelectionLength
            End Get
            Set(value As Integer)
                editor.SelectionLength = value
            End Set
        End Property

        Public Property TableNames As List(Of String) = New List(Of String)
        Public Property TableFields As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)

        Public Shadows Function Focus() As Boolean
            Return editor.Focus()
        End Function

        Private Sub Editor_PreviewKeyDown(sender As Object, e As KeyEventArgs)
            If e.Key = Key.F5 Then
                e.Handled = True
                RaiseEvent Execute()
            ElseIf e.Key = Key.Space AndAlso Keyboard.Modifiers = ModifierKeys.Control Then
                e.Handled = True
                CompleteWord()
            End If
        End Sub

        ''' <summary>Extends the word before the caret to the longest prefix its candidates share.</summary>
        Private Sub CompleteWord()
            Dim caret = editor.CaretIndex
            Dim start = caret
            While start > 0 AndAlso (Char.IsLetterOrDigit(editor.Text(start - 1)) OrElse "_.".Contains(editor.Text(start - 1)))
                start -= 1
            End While
            Dim word = editor.Text.Substring(start, caret - start)
            Dim dot = word.LastIndexOf("."c)
            Dim prefix = word.Substring(dot + 1)
            Dim candidates As IEnumerable(Of String)
            If dot >= 0 Then
                Dim fields As List(Of String) = Nothing
                If TableFields Is Nothing OrElse Not TableFields.TryGetValue(word.Substring(0, dot), fields) Then Return
                candidates = fields
            Else
                candidates = If(TableNames, New List(Of String))
            End If
            Dim matches = candidates.Where(Function(c) c.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)).ToList()
            If matches.Count = 0 Then Return
            Dim common = matches(0)
            For Each m In matches.Skip(1)
                Dim n = 0
                While n < common.Length AndAlso n < m.Length AndAlso Char.ToUpperInvariant(common(n)) = Char.ToUpperInvariant(m(n))
                    n += 1
                End While
                common = common.Substring(0, n)
            Next
            If common.Length <= prefix.Length Then Return
            editor.Text = editor.Text.Substring(0, caret - prefix.Length) & common & editor.Text.Substring(caret)
            editor.CaretIndex = caret - prefix.Length + common.Length
        End Sub
    End Class
End Namespace
