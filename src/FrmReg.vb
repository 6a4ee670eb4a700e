Option Strict Off
Option Explicit On

Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Data.TrendsGlobals

''' <summary>
''' Modal dialog that shows a time-derived challenge code and accepts an unlock code typed against
''' it, reporting acceptance to the caller. EnterRegCode fills the challenge, may disable the two
''' fixed override phrases, and blocks in ShowDialog. btnOK_Click, also reached by pressing Enter in
''' the unlock box, validates the entry and sets Lice, which EnterRegCode returns once the dialog
''' closes. A code with a high numeric suffix can also set GlobalVars.ImmediateAction for other code
''' to read, and btnRefresh regenerates the challenge.
''' </summary>
Friend Class FrmReg
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Result of the last check; load, cancel and every rejection set it False, and only an
	''' accepted code sets it True.
	''' </summary>
	Private Lice As Boolean
  Private ReadOnly businessLogic As IBusinessLogic

  Public Sub New(ByVal businessLogic As IBusinessLogic)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    Me.businessLogic = businessLogic

  End Sub

  ' This boolean is used to override using the DDMM codes for disabling CYBELIO Quick Codes
  ' and the functionality they control
  Dim NoCYBELIOQuickCodes As Boolean = False

  Private Const m_OVERRIDE1 As String = "THE MASTER"
  Private Const m_OVERRIDE2 As String = "SUNSHINE"

  Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click

        Dim lng_ManualOverride1 As Integer
        Dim intX As Integer
        Dim Card As Integer = 0
        ' Position of the first dash, 1-based and 0 if absent; the part before it is compared to
        ' the challenge and the part after carries the action number.
        Dim StartOfChk As Integer = InStr(txtUnlock.Text, "-")

			' A fixed phrase skips the dash parsing unless EnterRegCode disabled phrases, in which
			' case it falls through and is rejected for having no dash.
			If txtUnlock.Text = m_OVERRIDE1 And Not NoCYBELIOQuickCodes Then
        GoTo ContinueWithCheck
			End If

			If txtUnlock.Text = m_OVERRIDE2 And Not NoCYBELIOQuickCodes Then
        GoTo ContinueWithCheck
    End If

    If StartOfChk > 0 Then
      ' Val of each single character adds its digit while letters add 0, so challenge 1A2 sums to
      ' 3.
      For intX = 1 To Len(txtOverride.Text)
        lng_ManualOverride1 = lng_ManualOverride1 + Val(Mid(txtOverride.Text, intX, 1))
      Next
      For intX = 1 To Len(txtUnlock.Text.Substring(0, StartOfChk - 1))
        Card = Card + Val(Mid(txtUnlock.Text, intX, 1))
      Next
      ' Action number is the suffix minus the prefix digit sum; for example 12-30 gives Card 3 and
      ' action 27.
      GlobalVars.ImmediateAction = CShort(Val(Mid(txtUnlock.Text, StartOfChk + 1)) - Card)
      If GlobalVars.ImmediateAction > 25 Then
        ' Above 25 the suffix must equal the challenge digit sum plus Card plus 25; for 12-30 that
        ' needs challenge digits summing to 2, and a match stores 99 instead.
        If Val(Mid(txtUnlock.Text, StartOfChk + 1)) <> lng_ManualOverride1 + Card + 25 Then
          Lice = False
          MsgBox("You Have Entered An Invalid Override Code." & vbCrLf & vbCrLf & "Please Contact CYBELIO At (800)555-0100 For Further Help.", MsgBoxStyle.Exclamation, "Trends")
          txtUnlock.Text = ""
          txtUnlock.Focus()
          Exit Sub
        Else
          GlobalVars.ImmediateAction = 99
        End If
      End If
      ' Prefix kept in Tag for the final comparison below.
      txtUnlock.Tag = txtUnlock.Text.Substring(0, StartOfChk - 1)
    Else
      Lice = False
      MsgBox("You Have Entered An Invalid Override Code." & vbCrLf & vbCrLf & "Please Contact CYBELIO At (800)555-0100 For Further Help.", MsgBoxStyle.Exclamation, "Trends")
      txtUnlock.Text = ""
      txtUnlock.Focus()
      Exit Sub
    End If
ContinueWithCheck:
        Dim temp As Integer
        ' Recovers the number behind the hex challenge and rereads its octal digits as decimal;
        ' challenge 90 is 144, octal 220, so the prefix must equal Hex of 660, which is 294.
        temp = CInt(Oct(Val("&H" & txtOverride.Text)))

        If txtUnlock.Tag = Hex$(temp * 3) Or
           txtUnlock.Text.ToUpper = m_OVERRIDE1 Or
           txtUnlock.Text.ToUpper = m_OVERRIDE2 Then

            ' DoEvents around Close lets pending messages run before ShowDialog returns to
            ' EnterRegCode.
            Lice = True
            System.Windows.Forms.Application.DoEvents()
            Me.Close()
            System.Windows.Forms.Application.DoEvents()
            Me.Refresh()
            System.Windows.Forms.Application.DoEvents()

        Else

            Lice = False
            MsgBox("You Have Entered An Invalid Override Code." & vbCrLf & vbCrLf & "Please Contact CYBELIO At (800)555-0100 For Further Help.", MsgBoxStyle.Exclamation, "Trends")
            txtUnlock.Text = ""
            txtUnlock.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Cancel reports failure to EnterRegCode.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Lice = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears any action number left from an earlier run each time the dialog loads.
    ''' </summary>
    Private Sub FrmReg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Lice = False
        GlobalVars.ImmediateAction = 0
    End Sub

    Public Function EnterRegCode(ByRef parentForm As System.Windows.Forms.Form, Optional ByVal OverrideNoCYBELIOQuickCodes As Boolean = False) As Boolean
        Dim tempint As Integer

        Lice = False

        ' Challenge built from the seconds, minutes and month (first two characters of
        ' DateString), turned into octal digits read as decimal and shown in hex; btnRefresh_Click
        ' uses the same formula.
        tempint = CInt(Oct(16 * ((Val(Mid$(TimeString, 7, 2))) * 73) + ((Val(Mid$(TimeString, 4, 2))) * 39 + (Val(Mid$(TimeString, 7, 2))) * 37 + Val(DateString.Substring(0, 2)) * 34) * 3579))
        txtOverride.Text = Hex$(tempint)

        ' Only a parent named LogOnFrm disables the fixed phrases, and only when the caller did
        ' not pass True.
        If parentForm.Name = "LogOnFrm" And Not OverrideNoCYBELIOQuickCodes Then
            'aren't suposed to be able to turn off the CYBELIO Quick Codes from the option form
            NoCYBELIOQuickCodes = True
        End If

        ' Blocks until the form closes; Lice then holds the outcome of the last OK or Cancel.
        Me.ShowDialog(parentForm)
        EnterRegCode = Lice
        System.Windows.Forms.Application.DoEvents()
    End Function

    Private Sub txtOverrideCode_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUnlock.TextChanged

        If txtUnlock.Text <> vbNullString Then
            ' First character sets masking: A through H leave the text visible, anything else
            ' shows asterisks.
            Select Case Asc(UCase(txtUnlock.Text.Substring(0, 1)))
                Case 65 To 72
                    txtUnlock.PasswordChar = ""
                Case 73 To 100
                    txtUnlock.PasswordChar = "*"
                Case Else
                    txtUnlock.PasswordChar = "*"
            End Select
            ' Uppercasing keeps hex prefixes and phrases comparable; the caret is moved to the end
            ' because resetting Text moves it.
            txtUnlock.Text = UCase(txtUnlock.Text)
            txtUnlock.SelectionStart = Len(txtUnlock.Text)
            System.Windows.Forms.Application.DoEvents()
        End If

    End Sub

    Private Sub txtOverrideCode_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtUnlock.KeyPress
        Dim KeyAscii As Short
        KeyAscii = CShort(Asc(eventArgs.KeyChar))
        ' Enter submits the code the same way as clicking OK.
        If KeyAscii = 13 Then
            btnOK_Click(btnOK, New System.EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim tempint As Integer
        ' New challenge with the same formula as EnterRegCode, so a prefix computed for the old
        ' one no longer matches.
        tempint = CInt(Oct(16 * ((Val(Mid$(TimeString, 7, 2))) * 73) + ((Val(Mid$(TimeString, 4, 2))) * 39 + (Val(Mid$(TimeString, 7, 2))) * 37 + Val(DateString.Substring(0, 2)) * 34) * 3579))
        txtOverride.Text = Hex$(tempint)
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
