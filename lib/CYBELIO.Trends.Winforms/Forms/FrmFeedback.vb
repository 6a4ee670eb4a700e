Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data.TrendsGlobals

Namespace CYBELIO.Trends.Winforms.Forms

    ''' <summary>Takes the user's feedback and saves it, with who and where it came from, in WrkDir\Feedback.</summary>
    Public Class FrmFeedback
        Inherits Form

        ''' <summary>
        ''' Used here only for its Logger.
        ''' </summary>
        Private ReadOnly businessLogic As IBusinessLogic
        Friend ReadOnly txtFeedback As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
        Friend ReadOnly btnSend As New Button With {.Text = "Send", .Dock = DockStyle.Bottom, .Height = 30}

        Public Sub New(businessLogic As IBusinessLogic)
            Me.businessLogic = businessLogic
            Text = "Trends Feedback"
            Size = New Size(480, 320)
            StartPosition = FormStartPosition.CenterScreen
            ' The Fill text box is added before the docked button and label, because WinForms lays
            ' docked controls out from the last added to the first; the box therefore takes only
            ' the space they leave.
            Controls.Add(txtFeedback)
            Controls.Add(btnSend)
            Controls.Add(New Label With {.Text = "Tell us what works well and what does not:", .Dock = DockStyle.Top, .Height = 24})
            AddHandler btnSend.Click, AddressOf btnSend_Click
        End Sub

        Private Sub btnSend_Click(sender As Object, e As EventArgs)
            ' Text of only spaces or line breaks is refused and the form stays open.
            If txtFeedback.Text.Trim() = "" Then
                MessageBox.Show("Please write your feedback first.", Text)
                Return
            End If
            ' The thank-you message and closing follow only if SaveFeedback returns; its
            ' exceptions are not caught here.
            SaveFeedback(txtFeedback.Text)
            MessageBox.Show("Thank you for your feedback.", Text)
            Close()
        End Sub

        ''' <summary>Writes the feedback to a new file in WrkDir\Feedback and returns its path.</summary>
        Public Function SaveFeedback(feedback As String) As String
            Dim folder = IO.Path.Combine(GlobalVars.WrkDir, "Feedback")
            ' Creates WrkDir\Feedback on first use; nothing happens when it already exists.
            IO.Directory.CreateDirectory(folder)
            ' One timestamp feeds both the file name and the Date line, so they agree.
            Dim stamp = DateTime.Now
            ' Named Feedback_yyyyMMdd_HHmmss_UserID.txt, to the second, per user.
            Dim path = IO.Path.Combine(folder, $"Feedback_{stamp:yyyyMMdd_HHmmss}_{GlobalVars.UserID}.txt")
            ' A header of user, school, computer and date, then a blank line and the trimmed
            ' feedback.
            IO.File.WriteAllText(path, $"User: {GlobalVars.UserName} ({GlobalVars.UserID}){vbCrLf}School: {GlobalVars.School_ID}{vbCrLf}" &
                                       $"Computer: {Environment.MachineName}{vbCrLf}Date: {stamp:yyyy-MM-dd HH:mm:ss}{vbCrLf}{vbCrLf}{feedback.Trim()}{vbCrLf}")
            businessLogic.Logger.Information("Feedback saved to {Path}", path)
            Return path
        End Function
    End Class
End Namespace
