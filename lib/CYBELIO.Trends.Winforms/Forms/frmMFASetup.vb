Imports System.Security.Cryptography
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports OtpNet

Namespace CYBELIO.Trends.Winforms.Forms

    ''' <summary>
    ''' Sets the signed-in user's sign-in method on the user's passwrds row, which the login form
    ''' reads: MFA_Method 0 password only, 1 text message to MFA_Phone, 3 authenticator app with the
    ''' Base32 secret MFA_Secret. An app is only saved once a code from it checks out.
    ''' </summary>
    Public Class frmMFASetup
        Inherits Form

        ''' <summary>
        ''' The values written to passwrds.MFA_Method. LoadCurrent shows any stored value other than
        ''' 1 or 3 as password only.
        ''' </summary>
        Public Const MethodNone As Integer = 0
        Public Const MethodSms As Integer = 1
        Public Const MethodTotp As Integer = 3

        Private ReadOnly businessLogic As IBusinessLogic
        Friend ReadOnly optNone As New RadioButton With {.Text = "Password only", .AutoSize = True}
        Friend ReadOnly optSms As New RadioButton With {.Text = "Text message code", .AutoSize = True}
        Friend ReadOnly optTotp As New RadioButton With {.Text = "Authenticator app", .AutoSize = True}
        Friend ReadOnly txtPhone As New TextBox With {.Width = 200}
        Friend ReadOnly txtSecret As New TextBox With {.Width = 340, .ReadOnly = True}
        Friend ReadOnly txtCode As New TextBox With {.Width = 100, .MaxLength = 6}
        Friend ReadOnly btnSave As New Button With {.Text = "Save", .AutoSize = True}

        ''' <summary>
        ''' The flow panel stacks controls top-down in the order listed, so each label sits above
        ''' its input. LoadCurrent runs last, once every control exists.
        ''' </summary>
        Public Sub New(businessLogic As IBusinessLogic)
            Me.businessLogic = businessLogic
            Text = "Setup Multi Factor Authentication"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Dim layout As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Padding = New Padding(12)}
            layout.Controls.AddRange(New Control() {
                New Label With {.Text = "How should Trends check it is you when you sign in?", .AutoSize = True},
                optNone, optSms, New Label With {.Text = "Mobile phone number:", .AutoSize = True}, txtPhone,
                optTotp, New Label With {.Text = "Add this key to your authenticator app:", .AutoSize = True}, txtSecret,
                New Label With {.Text = "Code shown by the app:", .AutoSize = True}, txtCode, btnSave})
            Controls.Add(layout)
            ' Enter runs the same save as the button.
            AcceptButton = btnSave
            ' optNone needs no handler: checking it unchecks the other radio button in the panel,
            ' whose CheckedChanged then runs MethodChanged.
            AddHandler optSms.CheckedChanged, AddressOf MethodChanged
            AddHandler optTotp.CheckedChanged, AddressOf MethodChanged
            AddHandler btnSave.Click, AddressOf btnSave_Click
            LoadCurrent()
        End Sub

        ''' <summary>A new random 160-bit secret in Base32, as authenticator apps take it.</summary>
        Public Shared Function NewSecret() As String
            ' 20 bytes from the cryptographic generator give the 160-bit secret, which comes out
            ' as 32 Base32 characters.
            Dim bytes(19) As Byte
            Using rng = RandomNumberGenerator.Create()
                rng.GetBytes(bytes)
            End Using
            Return Base32Encoding.ToString(bytes)
        End Function

        Private Sub LoadCurrent()
            Dim dt = businessLogic.DataAccess.GetDataTable("SELECT MFA_Method, MFA_Phone, MFA_Secret FROM passwrds WHERE PASS_autoinc_key = @UserId", {"@UserId", GlobalVars.UserID}, 120)
            Dim method = MethodNone
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim row = dt.Rows(0)
                ' A NULL method stays MethodNone.
                If Not IsDBNull(row("MFA_Method")) Then method = CInt(row("MFA_Method"))
                ' DBNull.ToString() gives "", so NULL phone and secret columns show empty boxes.
                txtPhone.Text = row("MFA_Phone").ToString()
                txtSecret.Text = row("MFA_Secret").ToString()
            End If
            ' A stored secret is kept so an app already set up keeps its codes; only an empty one
            ' is replaced. The new secret is saved only if the app method is saved.
            If txtSecret.Text = "" Then txtSecret.Text = NewSecret()
            ' Exactly one option ends up checked, e.g. a stored 2 checks Password only.
            optNone.Checked = (method <> MethodSms AndAlso method <> MethodTotp)
            optSms.Checked = (method = MethodSms)
            optTotp.Checked = (method = MethodTotp)
            ' Called directly because setting Checked to the value it already has raises no event,
            ' so the enabled states would otherwise stay at their defaults.
            MethodChanged(Nothing, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Only the inputs of the chosen method can be edited.
        ''' </summary>
        Private Sub MethodChanged(sender As Object, e As EventArgs)
            txtPhone.Enabled = optSms.Checked
            txtSecret.Enabled = optTotp.Checked
            txtCode.Enabled = optTotp.Checked
        End Sub

        Private Sub btnSave_Click(sender As Object, e As EventArgs)
            ' If neither SMS nor app is checked, the method is password only.
            Dim method = If(optSms.Checked, MethodSms, If(optTotp.Checked, MethodTotp, MethodNone))
            Dim problem = SaveMethod(method, txtPhone.Text, txtSecret.Text, txtCode.Text)
            ' On a problem the form stays open with the entries kept, so the user can correct
            ' them.
            If problem <> "" Then
                MessageBox.Show(problem, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            MessageBox.Show("Your sign-in method has been saved.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Close()
        End Sub

        ''' <summary>
        ''' Checks and saves a method for the signed-in user. Returns "" when saved, or what is wrong:
        ''' a phone number needs at least 10 digits (only digits are kept); an app needs a current code
        ''' from the secret.
        ''' </summary>
        Public Function SaveMethod(method As Integer, phone As String, secret As String, code As String) As String
            ' Only digits are kept and counted, e.g. "(555) 123-4567" gives 10 digits and passes,
            ' while "555-1234" gives 7 and is refused. A null phone counts as "".
            Dim digits = New String(If(phone, "").Where(AddressOf Char.IsDigit).ToArray())
            If method = MethodSms AndAlso digits.Length < 10 Then Return "Enter a mobile phone number of at least 10 digits."
            If method = MethodTotp Then
                Dim matched As Long
                ' The secret comes from txtSecret, trimmed. VerificationWindow(1, 1) accepts the
                ' code of the current time step or of one step before or after, which allows for
                ' small clock differences between the app and this computer.
                Dim totp As New Totp(Base32Encoding.ToBytes(secret.Trim()))
                If Not totp.VerifyTotp(If(code, "").Trim(), matched, New VerificationWindow(1, 1)) Then Return "The app code does not match. Enter the code your app shows now."
            End If
            ' The phone is stored only for SMS and the secret only for the app; every other case
            ' writes "". Switching methods therefore clears the other method's data, and a later
            ' app setup gets a fresh secret from LoadCurrent.
            businessLogic.DataAccess.ExecuteCommand("UPDATE passwrds SET MFA_Method = @Method, MFA_Phone = @Phone, MFA_Secret = @Secret WHERE PASS_autoinc_key = @UserId",
                {"@Method", method, "@Phone", If(method = MethodSms, digits, ""), "@Secret", If(method = MethodTotp, secret.Trim(), ""), "@UserId", GlobalVars.UserID}, 120)
            ' Updates the in-memory flag so the rest of the session sees the change without
            ' reloading.
            GlobalVars.UserMFASetup = (method <> MethodNone)
            businessLogic.Logger.Information("User {UserId} set sign-in method {Method}", GlobalVars.UserID, method)
            Return ""
        End Function
    End Class
End Namespace
