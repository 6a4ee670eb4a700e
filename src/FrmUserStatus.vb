Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data
Imports C1.Win.C1FlexGrid

Public Class FrmUserStatus
    Private ReadOnly businessLogic As IBusinessLogic
    Public Sub New(businessLogic As IBusinessLogic)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.businessLogic = businessLogic
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
    Private Sub FillGrid()
        ProgressBar1.Visible = True
        dgUserStatus.DataSource = getTrendsUsers()
        ProgressBar1.Visible = False
    End Sub
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        FillGrid()
    End Sub
    Private Sub FrmUserStatus_Load(sender As Object, e As EventArgs) Handles Me.Load
        FillGrid()
        ' Both buttons start disabled in the designer and are enabled here only for a profile of 1
        ' or more.
        If TrendsGlobals.GlobalVars.UserProfile >= 1 Then
            btnCleanStat.Enabled = True
            btnLogOff.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Bound grid columns follow this property order after the check column, and btnLogOff_Click
    ''' reads columns 2 and 3 as UserID and UserPC, so keep the order.
    ''' </summary>
    Private Class TrendsUser
        Public Property UserName As String
        Public Property UserID As String
        Public Property UserPC As String
        Public Property UserLastLoggedIn As Date
    End Class

    Private Sub btnCleanStat_Click(sender As Object, e As EventArgs) Handles btnCleanStat.Click
        Dim strSQL As String
        Using clsDA As New DataAccess(businessLogic.Logger)
            ' The cutoff uses the database server clock: run at 10:00, it removes logins before
            ' 10:00 the previous day.
            strSQL = "Delete from user_status where User_login < DATEADD(day, -1, getdate())"
            clsDA.ExecuteCommand(strSQL, Nothing, 120)
        End Using
        FillGrid()
        MsgBox("All user status records older than a day have been removed.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, Title:="Clean user Status")
    End Sub

    Private Function getTrendsUsers() As List(Of TrendsUser)
        Dim trendsUsers As New List(Of TrendsUser)

        Dim strSQL As String
        Using clsDA As New DataAccess(businessLogic.Logger)
            ' Uses the same four zero menu keys as the update in btnLogOff_Click, so both act on
            ' the same rows.
            strSQL = "select distinct
	                    User_Status.Pass_Autoinc_Key,
	                    User_Status.USER_Computer_Name, 
	                    (EMPL_lname + ', ' + EMPL_fname + '  {' + Pass_Name + '}') as PerName,
                        user_login as lastlogin
                  from user_status
	                    inner join passwrds on user_status.pass_autoinc_key = passwrds.pass_autoinc_key
	                    inner join empl_recs on passwrds.EMPL_autoinc_key = empl_recs.EMPL_autoinc_key
                  where 
                        user_status.BMNU_Autoinc_Key = 0 
                        and user_status.MMNU_Autoinc_Key = 0
                        and user_status.TMNU_Autoinc_Key = 0
                        and user_status.SMNU_Autoinc_Key = 0
                        and user_status.user_logged_in <> 45
                  ORDER BY 
	                    User_Computer_Name, 
	                    Pass_Autoinc_Key
"
            Using dtt As DataTableReader = clsDA.GetDataTable(strSQL, Nothing, 120).CreateDataReader
                If dtt.HasRows Then
                    While dtt.Read()
                        Dim trendsUser As New TrendsUser
                        trendsUser.UserID = dtt("Pass_Autoinc_key").ToString
                        trendsUser.UserPC = dtt("User_Computer_Name").ToString
                        trendsUser.UserName = dtt("PerName").ToString
                        trendsUser.UserLastLoggedIn = dtt("lastLogin")
                        trendsUsers.Add(trendsUser)
                    End While
                End If
            End Using
        End Using
        Return trendsUsers
    End Function

    Private Sub btnLogOff_Click(sender As Object, e As EventArgs) Handles btnLogOff.Click
        Dim IRow As Integer
        Dim strSQL As String
        Using clsDA As New DataAccess(businessLogic.Logger)
            ' Row 0 is the header row, so data starts at 1.
            For IRow = 1 To dgUserStatus.Rows.Count - 1
                ' The check column holds Nothing until a row has been ticked.
                If dgUserStatus(IRow, 0) IsNot Nothing Then
                    If CBool(Trim(dgUserStatus(IRow, 0))) = True Then
                        ' Sets user_logged_in to the same value that getTrendsUsers filters out,
                        ' so these sessions leave the list at the next refresh.
                        strSQL = "Update user_status set user_logged_in = 45 
                       where pass_autoinc_key = @pk 
                       and user_computer_name = @pc
                       and tmnu_autoinc_key = 0 
                       and mmnu_autoinc_key = 0 
                       and bmnu_autoinc_key = 0 
                       and smnu_autoinc_key = 0"
                        ' Columns 2 and 3 must hold UserID and UserPC; they follow the property
                        ' order of TrendsUser.
                        clsDA.ExecuteCommand(strSQL, {"@pk", dgUserStatus(IRow, 2), "@pc", dgUserStatus(IRow, 3)}, 120)
                    End If
                End If
            Next
        End Using
        FillGrid()
        MsgBox("All selected are being logged out if they are in the system.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, Title:="Log off Selected")
    End Sub

End Class
