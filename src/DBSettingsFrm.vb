' A modal dialog shows the database server name and lets the user change it. GetDBConnectSettings
' loads the stored server path, fills the text box from its argument, shows the dialog and returns
' the trimmed text. SetDBSettings refreshes the global server path and name from SYS_INFO, saves
' them, shows the dialog, saves the entered name, and on a confirmed change closes the main menu
' and opens a logon form. The buttons report the outcome through the form's Tag: "99" means Cancel
' and an empty string means OK.
Imports System.Data.SqlClient
Imports CYBELIO.Trends.Data
Imports Serilog

Friend Class DBSettingsFrm
    Inherits System.Windows.Forms.Form
    Private ReadOnly businessLogic As IBusinessLogic
    Private ReadOnly logger As ILogger

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(businessLogic As IBusinessLogic)
        MyBase.New
        InitializeComponent()
        Me.businessLogic = businessLogic
        ' Only this constructor sets the business logic and logger, which SetDBSettings hands on
        ' to DataAccess and LogOnFrm.
        logger = businessLogic.Logger.ForContext(Of DBSettingsFrm)()
    End Sub

	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		' SetDBSettings reads "99" after ShowDialog returns and leaves without saving anything.
		Tag = "99"
		' Close ends ShowDialog but keeps the form (it is modal), so the caller can still read the
		' text box. Under Mono only Close enables again the windows that ShowDialog disabled.
		Me.Close()
	End Sub

	Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
		Tag = ""
		Me.Close()
	End Sub

    Function GetDBConnectSettings(ByRef ServerNM As String) As String
        TrendsGlobals.GlobalVars.ServerPath = GetSettingDB("Trends", "Settings", "ServerPath", "None")
        txtServerName.Text = ServerNM
        ' The text box Tag keeps the name as it was before editing.
        txtServerName.Tag = ServerNM
        txtServerName.Enabled = True
        Label1.Enabled = True
		Label2.Text = TrendsGlobals.GlobalVars.ServerPath.ToUpper()
		ShowDialog()
        ' Tag is not checked here, so the text is returned whether OK or Cancel closed the dialog.
        Return Trim(txtServerName.Text)
    End Function

    Private Sub SetTheme()
    End Sub

	Sub SetDBSettings(Optional ByRef HideReboot As Boolean = False)
		Dim rsSettings As DataTableReader
		Dim RunKeySet As Boolean
		Dim srvname As String = GetSettingXml("Trends", "Settings", "ServerName", "None")
		Dim sql As String
        Using DAL As New DataAccess(logger)
            sql = "SELECT * FROM SYS_INFO"
            ' The null-conditional call leaves rsSettings Nothing when GetDataTable returns
            ' Nothing.
            rsSettings = DAL.GetDataTable(sql, Nothing, 120)?.CreateDataReader()
            ' Only the first SYS_INFO row is read. With no row (or no answer), the globals keep their
            ' earlier values.
            If rsSettings IsNot Nothing AndAlso rsSettings.Read() Then
                TrendsGlobals.GlobalVars.ServerPath = CStr(rsSettings("Sysi_Database_Path"))
                TrendsGlobals.GlobalVars.ServerName = CStr(rsSettings("SYSI_Server_Name"))
            End If

            ' The If fallbacks store an empty string when a global is still Nothing. The SYS_INFO
            ' name goes under ServerNM, a different key from the ServerName key that the text box
            ' is filled from.
            SaveSettingDB("Trends", "Settings", "ServerPath", If(TrendsGlobals.GlobalVars.ServerPath, ""))
            SaveSettingXml("Trends", "Settings", "ServerNM", If(TrendsGlobals.GlobalVars.ServerName, ""))

            Label2.Text = If(TrendsGlobals.GlobalVars.ServerPath, "").ToUpper()

            txtServerName.Text = srvname.Trim()
            txtServerName.Tag = srvname.Trim()
            txtServerName.Enabled = True
            Label1.Enabled = True
            ' If the name changed and the user answers No, the dialog opens again. For example,
            ' editing "SRV1" to "SRV2" and answering No shows it again, and answering Yes sets
            ' RunKeySet. With HideReboot set, any OK ends the loop without a prompt.
            Do
                ShowDialog()
                If CStr(Tag) = "99" Then
                    Close()
                    Exit Sub
                End If
                RunKeySet = False
                If HideReboot Then Exit Do
                ' The compared text is untrimmed, so " SRV1" counts as a change from "SRV1".
                If txtServerName.Text <> CStr(txtServerName.Tag) Then
                    If MsgBox("Trends Must Reboot For Changes To Take Effect!", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Trends") = MsgBoxResult.No Then
                        Continue Do
                    End If
                    RunKeySet = True
                End If
                Exit Do
            Loop

            SaveSettingXml("Trends", "Settings", "ServerName", Trim(txtServerName.Text))

            If RunKeySet Then
                If Not TrendsGlobals.GlobalVars.BadShutDown Then
                    ' BadShutdown is written as False only when the global flag is not already
                    ' set.
                    SaveSettingDB("Trends", "Settings", "BadShutdown", CStr(False))
                End If

                InitSW = True

                ' The main menu is found by its form name and closed before the logon dialog is
                ' shown and disposed.
                Application.OpenForms("MainMenuFrm").Close()

                Using frmLogon As New LogOnFrm(businessLogic)
                    frmLogon.ShowDialog()
                End Using
            End If

            Close()
        End Using
    End Sub

	Private Sub DBSettingsFrm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Tag = ""
		Cursor.Current = System.Windows.Forms.Cursors.Default
		SetTheme()
	End Sub

	Private Sub txtServerName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtServerName.Enter
		' Selecting all the text on entry makes typing replace the whole name.
		txtServerName.SelectionStart = 0
		txtServerName.SelectionLength = txtServerName.Text.Length
	End Sub

	Private Sub txtServerName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtServerName.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		' Pressing Enter (13) clicks OK, which closes the dialog.
		If KeyAscii = 13 Then
			btnOK.PerformClick()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Dim _frm As New CYBELIO.Trends.Winforms.Forms.frmUnlock
        _frm.Show()
    End Sub
End Class
