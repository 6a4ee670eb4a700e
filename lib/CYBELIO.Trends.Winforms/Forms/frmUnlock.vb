Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Data.TrendsGlobals

Namespace CYBELIO.Trends.Winforms.Forms

    ''' <summary>
    ''' Lists the users locked out of sign-in (by the administrator or by 10 bad attempts) and unlocks
    ''' the one chosen, clearing the bad-attempt count.
    ''' </summary>
    Public Class frmUnlock
        Inherits Form

        ''' <summary>
        ''' DisplayMember and ValueMember are set before binding, so SelectedValue is the user's
        ''' PASS_autoinc_key.
        ''' </summary>
        Friend ReadOnly lstUsers As New ListBox With {.Dock = DockStyle.Fill, .DisplayMember = "PASS_name", .ValueMember = "PASS_autoinc_key"}
        Friend ReadOnly btnUnlock As New Button With {.Text = "Unlock", .Dock = DockStyle.Bottom, .Height = 30}

        Public Sub New()
            Text = "Unlock User"
            Size = New Size(320, 360)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(lstUsers)
            Controls.Add(btnUnlock)
            AddHandler btnUnlock.Click, AddressOf btnUnlock_Click
            ' The list is filled when the form is built.
            LoadLockedUsers()
        End Sub

        ''' <summary>
        ''' The query has the same two lock conditions as the class summary: a non-zero lock flag or
        ''' 10 or more bad attempts. The DataAccess is disposed after the query, while the returned
        ''' table stays bound to the list.
        ''' </summary>
        Public Sub LoadLockedUsers()
            Using da As New DataAccess(GlobalVars.Logger)
                lstUsers.DataSource = da.GetDataTable("SELECT PASS_autoinc_key, PASS_name FROM passwrds WHERE PASS_UserLocked <> 0 OR PASS_UserBadLoginAttempts >= 10 ORDER BY PASS_name", Nothing, 120)
            End Using
        End Sub

        ''' <summary>Unlocks the user and returns whether a row changed.</summary>
        Public Function UnlockUser(passAutoincKey As Integer) As Boolean
            Using da As New DataAccess(GlobalVars.Logger)
                ' Clears both the lock flag and the bad-attempt count, since either one alone
                ' keeps the user in the list.
                Dim rows = da.ExecuteCommand("UPDATE passwrds SET PASS_UserLocked = 0, PASS_UserBadLoginAttempts = 0 WHERE PASS_autoinc_key = @Key", {"@Key", passAutoincKey}, 120)
                GlobalVars.Logger.Information("User {Key} unlocked", passAutoincKey)
                ' Returns False when no row has that key; the message is logged either way.
                Return rows > 0
            End Using
        End Function

        Private Sub btnUnlock_Click(sender As Object, e As EventArgs)
            ' An empty list or no selection gives Nothing here, and the click does nothing.
            If lstUsers.SelectedValue Is Nothing Then Return
            UnlockUser(CInt(lstUsers.SelectedValue))
            ' The list is reloaded so the unlocked user drops out of it.
            LoadLockedUsers()
        End Sub
    End Class
End Namespace
