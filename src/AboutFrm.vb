' Fills the About dialog with the app version, the school's name and number from shared globals,
' and install details read from the school's SYS_INFO row. The constructor that takes the business
' logic supplies the logger the data access needs. On load, the row's last-update and backup
' timestamps become labels, and cloud-hosted installs then override them.
Option Explicit On
Imports Serilog
Imports CYBELIO.Trends.Data.TrendsGlobals.GlobalVars

Friend Class AboutFrm
    Private ReadOnly businessLogic As IBusinessLogic
    Private ReadOnly logger As ILogger

    Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Chains to the parameterless constructor so the designer controls exist before the logger is
    ''' derived from the business logic.
    ''' </summary>
    Public Sub New(businessLogic As IBusinessLogic)
        Me.New
        Me.businessLogic = businessLogic
        logger = businessLogic.Logger.ForContext(Of AboutFrm)()
    End Sub
    Private Sub btnClose_Click(eventSender As Object, eventArgs As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub AboutFrm_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        ' Uses Major, Minor and Revision, not Build, so version 3.1.x.7 shows as "Version
        ' 03.01.007".
        lblVersion.Text = "Version " & Format(My.Application.Info.Version.Major, "#00") & "." &
                          Format(My.Application.Info.Version.Minor, "#00") & "." & Format(My.Application.Info.Version.Revision, "000")
        lblSchoolName.Text = SysIdName.ToUpper()
        lblSchoolID.Text = "School Number: " & CStr(SysIdNum)

        Dim sql As String

        Using dataAccess As New DataAccess(logger)

            sql = "Select SYSI_Last_FTP_Update, sysi_database_path, sysi_fwusername, sysi_last_offsite " &
                "from SYS_INFO WHERE sysi_id_num = @SysIdNum"
            ' Parameters go as alternating name/value strings, keeping SysIdNum out of the SQL
            ' text.
            Dim dataReader As DataTableReader = dataAccess.GetDataTable(sql, New String() {"@SysIdNum", CStr(SysIdNum)}, 120).CreateDataReader

            While dataReader.Read()

                lblSharedPath.Text = CStr(dataReader.Item("Sysi_Database_Path"))
                If Not IsDBNull(dataReader.Item("Sysi_Last_FTP_Update")) Then
                    ' The day gap is stored in the shared TotFTPDays global, and -1 marks a
                    ' missing timestamp for the label logic below.
                    TotFTPDays = DateDiff(DateInterval.Day, CDate(dataReader.Item("Sysi_Last_FTP_Update")), Now)
                Else
                    TotFTPDays = -1
                End If
                If Not IsDBNull(dataReader.Item("sysi_fwusername")) Then
                    lblNightlyBackup.Text = CDate(dataReader.Item("sysi_fwusername")).ToString("MMM dd, yyyy hh:mm tt")
                    lblNightlyBackup.Visible = True
                End If
                ' AndAlso keeps CDate from running on DBNull, and only timestamps after the fixed
                ' cutoff are shown.
                If Not IsDBNull(dataReader.Item("sysi_last_offsite")) AndAlso CDate(dataReader.Item("sysi_last_offsite")) > #1/16/2013# Then
                    lblOffsiteBackup.Text = CDate(dataReader.Item("sysi_last_offsite")).ToString("MMM dd, yyyy hh:mm tt")
                    lblOffsiteBackup.Visible = True
                End If
                ' A negative count other than -1 matches neither branch and leaves the label as
                ' designed.
                If TotFTPDays = -1 Then
                    lblLastUpdate.Text = "No Update Found For This Installation!"
                ElseIf TotFTPDays >= 0 Then
                    lblLastUpdate.Text = CDate(dataReader.Item("Sysi_Last_FTP_Update")).ToString("MMM dd, yyyy hh:mm tt")
                End If
                ' Hide backup and shared path labels and values if this is on an CYBELIO Cloud instance
                If IsOnCloud Then
                    ' These run after the values were set, so on cloud they replace them: the
                    ' update label shows today's date.
                    lblNightlyBackupLabel.Visible = False
                    lblNightlyBackup.Visible = False
                    lblSharedPathLabel.Visible = False
                    lblSharedPath.Visible = False
                    lblLastUpdate.Text = FormatDateTime(Now, DateFormat.LongDate)
                    lblOffsiteBackup.Text = "This school is hosted on the CYBELIO cloud platform."
                End If

            End While
        End Using

        Me.Show()

    End Sub
End Class
