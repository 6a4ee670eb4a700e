Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
''' <summary>
''' Two-step dialog: the current password must be confirmed before the new-credentials panel is
''' filled in and saving is enabled.
''' </summary>
Public Class ChgLoginPassFrm
    Private ReadOnly businessLogic As IBusinessLogic
    Private ReadOnly logger As Serilog.ILogger
  Public Sub New(businessLogic As IBusinessLogic)
        InitializeComponent()
        Me.businessLogic = businessLogic
        logger = businessLogic.Logger.ForContext(Of ChgLoginPassFrm)
  End Sub
  Private Sub ChgLoginPassFrm_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
    ' Puts the new-credentials panel at the same spot as the current-password panel and keeps it
    ' behind, so hiding the current panel later reveals it.
    NewCredsPanel.Left = CurrentPassPanel.Left
    NewCredsPanel.SendToBack()
    SetTheme()
  End Sub
  ''' <summary>
  ''' Stores the logged-in password, uppercased, in the text box Tag as the value btnOkCurrent_Click
  ''' checks against, then shows the form modally; Tag must be set before ShowDialog.
  ''' </summary>
  Public Sub ChngUserNM()
    txtCurrentPassword.Tag = CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserPassword.ToUpper
    Me.ShowDialog()
  End Sub
  Private Sub SetTheme()
    ' Picks the icon variant that matches the theme's icon colour.
    If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then
      PictureBox2.Image = My.Resources.Resources.ChangeLoginPassword_White
    Else
      PictureBox2.Image = My.Resources.Resources.ChangeLoginPassword_Black
    End If
  End Sub

  Private Sub txtCurrentPassword_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles txtCurrentPassword.TextChanged

    ' Input that is only whitespace counts as empty, so OK stays disabled.
    If Trim(Me.txtCurrentPassword.Text) = "" Then
      Me.btnOkCurrent.Enabled = False
    Else
      Me.btnOkCurrent.Enabled = True
    End If

  End Sub
  Private Sub txtCurrentPassword_Enter(eventSender As Object, eventArgs As EventArgs) Handles txtCurrentPassword.Enter

    ' Selects all existing text on entry so typing replaces it.
    Me.txtCurrentPassword.SelectionStart = 0
    Me.txtCurrentPassword.SelectionLength = VB.Len(Me.txtCurrentPassword.Text)

  End Sub
  Private Sub txtCurrentPassword_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles txtCurrentPassword.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    ' Enter (code 13) submits as if OK were clicked.
    If KeyAscii = 13 Then
      btnOkCurrent.PerformClick()
    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    ' A key code of 0 is swallowed.
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If
  End Sub
  Private Sub btnOkCurrent_Click(eventSender As Object, eventArgs As EventArgs) Handles btnOkCurrent.Click
    ' Both sides are uppercased, so "abc" matches a stored "ABC". On a mismatch the box is cleared
    ' and the dialog stays on the current panel.
    If Me.txtCurrentPassword.Text.ToUpper <> Me.txtCurrentPassword.Tag.ToString.ToUpper Then
      MsgBox("The Password Entered Is Incorrect!" & vbNewLine & "Enter Trends Password Or Call Administrator.", _
    MsgBoxStyle.Exclamation, "Trends")
      Me.txtCurrentPassword.Text = ""
      Me.txtCurrentPassword.Focus()
      Exit Sub
    End If

    ' Hiding this panel exposes the new-credentials panel behind it, prefilled with the current
    ' name and password for editing.
    Me.CurrentPassPanel.Visible = False
    Me.btnSaveNew.Enabled = True
    Me.txtNewPassword.Enabled = True
    Me.txtNewPassword2.Enabled = True
    Me.txtUsername.Text = CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserName
    Me.txtNewPassword.Text = CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserPassword
    Me.txtNewPassword2.Text = CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserPassword
    ' Lets the panel change repaint before focus moves.
    Application.DoEvents()
    Me.txtNewPassword.Focus()
  End Sub
  Private Sub btnSaveNew_Click(eventSender As Object, eventArgs As EventArgs) Handles btnSaveNew.Click
    Dim cmd As String
    Using da = New DataAccess(logger)
        ' The comparison ignores case; only the Else branch acts, clearing both boxes.
        If Me.txtNewPassword.Text.ToUpper = Me.txtNewPassword2.Text.ToUpper Then
        Else
        MsgBox("Passwords Do Not Match." & vbNewLine & vbNewLine & "Please Try Again.", _
            MsgBoxStyle.Exclamation, "Trends")
        Me.txtNewPassword.Text = ""
        Me.txtNewPassword2.Text = ""
        Me.txtNewPassword.Focus()
        Exit Sub
      End If
      ' Finds other rows, excluding the current user's key, whose Pass_Name equals the entered
      ' user name; @Password carries that name.
      cmd = "SELECT * FROM Passwrds WHERE Pass_Autoinc_Key <> @UserId  AND Pass_Name = @Password"
      Dim RS_Temp = da.GetDataTable(cmd, {"@UserId", CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserID.ToString(),
                                      "@Password", Me.txtUsername.Text}, 120)
      ' Any match means the name is taken, and nothing is written.
      If RS_Temp.Rows.Count <> 0 Then
        MsgBox(String.Format("The Entered User Name Is Already In Use.{0}You Must Enter A Unique User Name.", vbCr & vbCr), _
               MsgBoxStyle.Exclamation, "Trends")
        Me.txtUsername.Text = ""
        Me.txtUsername.Focus()
        Exit Sub
      End If
      ' Writes the name and password to the current user's row in one statement, with a 120-second
      ' timeout.
      cmd = "UPDATE Passwrds SET Pass_Name=@Username, Pass_Password=@Password WHERE Pass_Autoinc_Key = @UserId"
      da.ExecuteCommand(cmd, {"@Username", Me.txtUsername.Text, "@Password", Me.txtNewPassword.Text,
                                    "@UserId", CStr(CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserID)}, 120)
    End Using
    ' Global credentials change only after the update, so later code sees the new values.
    CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserName = Me.txtUsername.Text
    CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserPassword = Me.txtNewPassword.Text
    MsgBox("Password saved!", MsgBoxStyle.Information, "Trends")
    Me.Close()
  End Sub

End Class
