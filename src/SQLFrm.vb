' Hosts a WPF SQL script editor inside a Windows Forms window, lists the database's base tables in
' a side grid, and runs the editor's text against the configured SQL Server database, showing
' SELECT results in two grids. Load gives the editor the table names and a column list per table,
' routes its Execute event to the same handler as the execute button, and only then sets the flag
' that the resize handler checks. The text is split on semicolons: SELECT statements go through
' DataAccess.GetDataTable, and every other statement runs on a fresh SqlConnection of its own.
' Menu handlers run fixed maintenance scripts: an index rebuild, a fragmentation report, a
' duplicate-row purge, and an irreversible scramble that overwrites personal data and then ends
' the process. Closing rereads GlobalVars.DBName from settings, then either re-enables the main
' menu timers or opens a log-on form, depending on how the form was shown.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports Serilog
Imports System.Data.SqlClient
Imports System.IO
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports CYBELIO.Winforms
Imports System.Windows.Forms.Integration
Imports System.Windows

''' <summary>
''' Form state splits into two groups. The WPF editor and its host exist only after Load. Two flags
''' steer the rest: IsFormLoaded gates the resize handler, and LoadedByOverride decides what happens
''' when the form closes.
''' </summary>
Friend Class SQLFrm
    ''' <summary>
    ''' Captured in Load from the current location and a fixed 1250×699 size. It is the reference
    ''' rectangle passed to each CommonFormRoutines call there.
    ''' </summary>
    Private originalFormSize As Drawing.Rectangle
    ''' <summary>
    ''' The same list instance goes first to CommonFormRoutines.GetOriginalSizeControls and then to
    ''' the two resize routines called after it in Load.
    ''' </summary>
    Dim l_ControlList As New List(Of ControlItem)
    ' Define a class-level variable to store the ElementHost instance
    Private ctrlHost As ElementHost
    ''' <summary>
    ''' The WPF editor placed in ctrlHost. It is Nothing until Load runs, so every handler that
    ''' reads control.Content or the selection assumes the form has already loaded.
    ''' </summary>
    Private control As CYBELIO.WPF.ScriptEditor
    ''' <summary>
    ''' Supplies the logger and the connection string used by ExecuteSqlAndReturnRowsAffected. Every
    ''' other query here builds its own DataAccess from the logger instead.
    ''' </summary>
    Private ReadOnly businessLogic As IBusinessLogic
    ''' <summary>
    ''' Passed to each new DataAccess this form creates.
    ''' </summary>
    Private ReadOnly logger As ILogger

    ''' <summary>
    ''' businessLogic must not be Nothing: its Logger is dereferenced right here, so a null argument
    ''' fails in the constructor rather than later.
    ''' </summary>
    Public Sub New(businessLogic As IBusinessLogic)
        ' This call is required by the designer.
        InitializeComponent()
        Me.businessLogic = businessLogic
        ' Serilog's ForContext attaches SQLFrm as the source context of every event written
        ' through this logger.
        Me.logger = businessLogic.Logger.ForContext(Of SQLFrm)()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' The order here matters. The size is fixed before the resize routines capture the controls.
    ''' The editor is created and parented before its table lists are assigned. IsFormLoaded is set
    ''' last, so Resize events raised during setup, including the one from assigning Size, skip the
    ''' layout code that reads ctrlHost.
    ''' </summary>
    Private Sub SQLFrm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Save the original form size
        Size = New Drawing.Size(1250, 699)
        ' The baseline for scaling is the fixed 1250×699 size, not the designer size; only the
        ' position comes from the live form.
        originalFormSize = New Drawing.Rectangle(Me.Location.X, Me.Location.Y, 1250, 699)
        CommonFormRoutines.GetOriginalSizeControls(Me, l_ControlList)
        CommonFormRoutines.ResizeFormToSmallerMonitorAsync(Me, originalFormSize, l_ControlList)
        CommonFormRoutines.EnableOptimizedResize(Me, originalFormSize, l_ControlList)

        ' Create a new instance of the ElementHost control
        ctrlHost = New ElementHost() With {
        .Dock = DockStyle.Fill,
        .Width = Panel1.Width,
        .Height = Panel1.Height
    }

        ' Add the new control to the Controls collection of the Panel or any other container
        Panel1.Controls.Add(ctrlHost)

        ' Now let's load the WPF script editor and bind it to the ScriptEditor class
        control = New CYBELIO.WPF.ScriptEditor()
        ' In WPF, InitializeComponent loads the control's XAML-defined content. Here it is called
        ' explicitly before the control is handed to the host and filled with table data.
        control.InitializeComponent()
        ' Setting Child places the WPF control into the Windows Forms control tree; the host was
        ' docked to fill Panel1 when it was created.
        ctrlHost.Child = control
        ' AutoSize is switched on after the child is attached; the Resize handler later sets the
        ' host width again from Panel1.
        ctrlHost.AutoSize = True
        ' These two assignments each do their own database work. Table names come through
        ' DataAccess. Column lists come through one SqlConnection that issues one name query and
        ' then one query per table. With 30 tables that is one query here and 31 in the next call.
        control.TableNames = GetTablesList()
        control.TableFields = GetTableFieldsFromDatabase()
        ' After this, running from inside the editor and pressing the execute button reach the
        ' same code path.
        AddHandler control.Execute, AddressOf Executed
        ' The table list is queried again rather than reused from control.TableNames, so this grid
        ' reflects the database at the moment of this second query.
        FillAndFormatTablesGrid()
        ' Whatever the designer set, the loaded form does not stay above other windows.
        TopMost = False

        control.Focus()

        ' Set the flag to indicate that the form is loaded
        IsFormLoaded = True
    End Sub

    ''' <summary>
    ''' Forwards the editor's Execute event to the execute button by simulating a click, so both
    ''' entry points end in c1SplitExecute_Click.
    ''' </summary>
    Private Sub Executed()
        c1SplitExecute.PerformClick()
    End Sub

    ''' <summary>
    ''' Row 0 of flxTables is its header, so the grid gets one row more than there are tables, and
    ''' data row n shows lstTables(n - 1). With three tables, Rows.Count becomes 4 and rows 1 to 3
    ''' receive items 0 to 2. An empty list leaves only the header row.
    ''' </summary>
    Private Sub FillAndFormatTablesGrid()
        Dim lstTables As List(Of String) = New List(Of String)()

        ' Fill lstTables with table names
        lstTables = GetTablesList()

        ' Format the flxTables grid
        flxTables.ExtendLastCol = True
        ' Column 1 holds the table names; its star width lets it take the space the grid has left.
        flxTables.Cols(1).StarWidth = "1*"
        flxTables.Cols(1).TextAlign = TextAlignEnum.GeneralCenter
        ' Setting Rows.Count adds or removes rows to match; the loop below then overwrites column
        ' 1 of each data row.
        flxTables.Rows.Count = lstTables.Count + 1

        For Each row As Row In flxTables.Rows
            If row.Index <> 0 Then
                ' Row.Index follows display order, so the alphabetical order from the query is the
                ' order shown.
                row(1) = lstTables(row.Index - 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears only the editor text. The result grids, the record label and the save button keep
    ''' their state from the last run.
    ''' </summary>
    Private Sub btnClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnClear.Click
        control.Content.Text = ""
    End Sub

    ''' <summary>
    ''' Runs one statement on a connection that is opened and disposed inside this call, and returns
    ''' ExecuteNonQuery's count. That count is the rows changed by INSERT, UPDATE or DELETE, or -1
    ''' for statements that report no row count, such as DDL or a batch under SET NOCOUNT ON. The
    ''' timeout is the SqlCommand timeout in seconds, so 1800 allows thirty minutes.
    ''' </summary>
    Private Function ExecuteSqlAndReturnRowsAffected(commandText As String, timeout As Integer) As Integer
        Dim rowsAffected As Integer

        Try
            ' The connection string comes from businessLogic.DataAccess, not from a new DataAccess
            ' as the other queries in this form use.
            Using connection As New SqlConnection(businessLogic.DataAccess.ConnectionString)
                connection.Open()

                Using command As New SqlCommand(commandText, connection)
                    ' Set the command timeout
                    command.CommandTimeout = timeout

                    ' Execute the command
                    rowsAffected = command.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            ' The message is shown here and the exception is then rethrown, so the caller's own
            ' catch shows a second message for the same failure.
            MessageBox.Show($"Error executing command: {ex.Message}")
            Throw ' Re-throw the exception to stop execution if the command fails
        End Try

        Return rowsAffected
    End Function


    ''' <summary>
    ''' Exports whatever dgvQuery currently holds as tab-delimited text. A cancelled dialog returns
    ''' from inside the Try block, so no file is written and no message appears.
    ''' </summary>
    Private Sub btnSaveResultsToFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSaveResultsToFile.Click
        ' Asks for the export folder of the TAB type, creating it if it is missing. The path is
        ' either the dialog's starting folder or, when no dialog is shown, the folder that
        ' receives the default file name.
        Dim strExportDir As String = modSettings.GetDocsFolder(ExportFileType.TAB, ValidationOptions.CreateIfNotExist, InvalidPathOptions.None, "").DocPath
        Dim strContents As String

        Try
            ' With SysIdNum 999 no dialog is shown. The file is then written under its default
            ' name in strExportDir, the export folder from settings.
            If GlobalVars.SysIdNum <> 999 Then
                ' Always display choose dialog if user is not in development mode
                Dim savedlg As New SaveFileDialog()
                With savedlg
                    ' Only .txt is offered; the content written is tab-delimited whatever
                    ' extension the user types.
                    .Filter = "txt files (*.txt)|*.txt"
                    .FilterIndex = 1

                    ' set the initial directory
                    .InitialDirectory = strExportDir
                    .Title = "Save File"
                    ' The suggested name matches the one used when no dialog is shown, so both
                    ' paths default to TrendsSQL_GRID.txt.
                    .FileName = "TrendsSQL_GRID.txt"

                End With
                ' After OK, strExportDir no longer holds a folder but the full chosen file path,
                ' which the writer and both messages then use.
                If DialogResult.OK = savedlg.ShowDialog() Then
                    strExportDir = savedlg.FileName
                Else
                    Return
                End If
            Else
                ' Combine adds a separator only when the folder lacks one, so a folder X and a
                ' folder X\ both give X\TrendsSQL_GRID.txt.
                strExportDir = System.IO.Path.Combine(strExportDir, "TrendsSQL_GRID.txt")
            End If
            ' The text is built from dgvQuery, not flxResults; after a SELECT both grids are bound
            ' to the same DataTable.
            strContents = dgvQuery.ToTabDelimited(True)
            'Create the file.
            Using objWriter As TextWriter = New System.IO.StreamWriter(strExportDir)
                ' A StreamWriter opened with only a path overwrites an existing file and writes
                ' UTF-8. WriteLine adds a single line break after the whole block.
                objWriter.WriteLine(strContents)
                objWriter.Flush()
                objWriter.Close()
            End Using

            ' The message names the file path actually written, whether it was chosen in the
            ' dialog or built from the default name.
            MsgBox("File written to: " & strExportDir, MsgBoxStyle.Information, "Trends SQL Grid")

        Catch ex As Exception
            ' Any failure lands here with the target path shown, including a path the dialog
            ' returned that cannot be written. The exception's own message is not displayed.
            MsgBox("Unable to save file to:" & vbCrLf & vbCrLf & Space(3) & strExportDir)
        End Try

    End Sub

    ''' <summary>
    ''' Double-clicking a table name puts it into the editor. If text is selected, the selection is
    ''' replaced by the name. If nothing is selected, the name is appended to the end of the text,
    ''' wherever the caret is. For example, in 'SELECT * FROM x' with 'x' selected (start 14, length
    ''' 1), double-clicking Orders gives 'SELECT * FROM Orders'. Exceptions are swallowed without a
    ''' message.
    ''' </summary>
    Private Sub flxTables_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flxTables.DoubleClick
        ' Insert the table name to the SQL window at the cursor
        Try
            ' TopRow 0 is the header row, so a double-click there changes nothing.
            If flxTables.Selection.TopRow > 0 Then
                If control.SelectionLength() <> 0 Then 'selection is present
                    'trim out the selection from the textbox and do a replace
                    Dim selLen As Integer = control.SelectionLength()
                    Dim selStart = control.SelectionStart()
                    Dim temp As String = control.Content.Text
                    ' Remove followed by Insert at the same start index keeps the text before and
                    ' after the selection in place.
                    temp = temp.Remove(selStart, selLen).Insert(selStart, flxTables.Item(flxTables.Selection.TopRow, 1))
                    control.Content.text = temp
                Else 'no selection was present
                    control.Content.text += flxTables.Item(flxTables.Selection.TopRow, 1)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stays False throughout Load, so Resize events raised before ctrlHost exists never reach the
    ''' layout code. Load sets it at its very end.
    ''' </summary>
    Private IsFormLoaded As Boolean
    ''' <summary>
    ''' Keeps the editor panel as wide as the results grid, and stretches the table list down to the
    ''' grid's bottom edge less the label height. For example, dgvQuery at Top 300 with Height 350,
    ''' and Label1 20 high, gives flxTables a height of 630.
    ''' </summary>
    Private Sub SQLFrm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Check if the form is loaded before resizing controls
        If IsFormLoaded Then
            Me.Panel1.Width = dgvQuery.Width
            Me.ctrlHost.Width = Me.Panel1.Width
            flxTables.Height = dgvQuery.Height + dgvQuery.Top - Label1.Height
        End If

    End Sub

    ''' <summary>
    ''' Set only by OverrideLoad and never cleared. On close it chooses between opening a log-on
    ''' form and re-enabling the main menu timers.
    ''' </summary>
    Private LoadedByOverride As Boolean = False
    ''' <summary>
    ''' Shows the form owned by parentForm and marks it, so that closing it opens a new log-on form
    ''' instead of touching the main menu. Callers that want that close behaviour must use this
    ''' method rather than Show.
    ''' </summary>
    Public Sub OverrideLoad(ByRef parentForm As Form)
        LoadedByOverride = True
        Me.Show(parentForm)
    End Sub


    ''' <summary>
    ''' Runs for every close reason. The working database name is reread from settings, and a USE
    ''' for it is sent through a fresh DataAccess with any failure ignored. The step that depends on
    ''' how the form was opened comes after.
    ''' </summary>
    Private Sub SQLFrm_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason


        ' reset DBName in case Navigator, etc. were used prior to exitting this form
        ' this will prevent inadvertent changes to the "Wrong" DB
        GlobalVars.DBName = GetSettingXml("Trends", "Settings", "WorkingDB", "TrendsSQL")

        ' This DataAccess is built from the form's logger just for the USE statement and is
        ' disposed right after it.
        Using g_Data As DataAccess = New DataAccess(logger)
            Try
                ' Closing brackets in the name are doubled so it stays one bracketed identifier; a
                ' name a]b becomes USE [a]]b].
                g_Data.ExecuteCommand("USE [" & Replace(GlobalVars.DBName, "]", "]]") & "]", Nothing, 120)
            Catch ex As Exception
                'ignore
            End Try
        End Using
        ' This path needs an open form named MainMenuFrm. OpenForms returns Nothing for a missing
        ' name, and the field access then throws inside FormClosing.
        If Not LoadedByOverride Then
            DirectCast(System.Windows.Forms.Application.OpenForms("MainMenuFrm"), MainMenuFrm).timerMisc.Enabled = True
            DirectCast(System.Windows.Forms.Application.OpenForms("MainMenuFrm"), MainMenuFrm).timerLockout.Enabled = True
        End If
        eventArgs.Cancel = Cancel

        ' The log-on form gets the same businessLogic and is shown modelessly, so it stays open
        ' after this form has closed.
        If LoadedByOverride = True Then
            ' Open up the trends setup log on form
            Dim logOnFrm As New LogOnFrm(businessLogic)
            logOnFrm.Show()
        End If
    End Sub
    ''' <summary>
    ''' Returns the sorted base-table names from INFORMATION_SCHEMA.TABLES through DataAccess; views
    ''' are excluded. On an error it shows a message and returns whatever it had collected, which is
    ''' an empty list when the query itself fails. Callers always receive a list, never Nothing.
    ''' </summary>
    Private Function GetTablesList() As List(Of String)
        Dim tableNames As List(Of String) = New List(Of String)()

        ' Only TABLE_NAME is read, without the schema, so two tables with the same name in
        ' different schemas appear as two equal entries.
        Dim query As String = "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE' order by table_name"
        Dim tablesDataTable As DataTable

        Try
            ' The DataTable is fully read inside this block, before the DataAccess is disposed.
            Using g_data As DataAccess = New DataAccess(logger)
                ' Execute the query and retrieve the data into a DataTable
                tablesDataTable = g_data.GetDataTable(query, Nothing, 120)

                ' Loop through the rows and populate the table names list
                For Each row As DataRow In tablesDataTable.Rows
                    tableNames.Add(row("TABLE_NAME").ToString())
                Next
            End Using

        Catch ex As Exception
            ' Handle the exception here (e.g., log, display error message)
            MessageBox.Show($"Error retrieving table names: {ex.Message}")
        End Try

        Return tableNames
    End Function
    ''' <summary>
    ''' Maps each table name to its column names in ordinal order. One open connection serves the
    ''' name query and then one parameterized query per table. Each reader is closed by its Using
    ''' block before the next command runs, because a SqlConnection without MARS allows only one
    ''' open reader at a time. On failure the map holds the tables finished so far.
    ''' </summary>
    Private Function GetTableFieldsFromDatabase() As Dictionary(Of String, List(Of String))
        Dim tableFieldsDict As New Dictionary(Of String, List(Of String))

        Try
            Using g_data As DataAccess = New DataAccess(logger)
                ' Create a database connection
                Using connection As New SqlConnection(g_data.ConnectionString)
                    ' Opened once here, this connection is reused by GetTableNames and by every
                    ' column query in the loop, and is closed when the Using block ends.
                    connection.Open()
                    ' Get the table names
                    Dim tableNames As List(Of String) = GetTableNames(connection)

                    ' Loop through each table and retrieve the fields
                    For Each tableName As String In tableNames
                        ' Query to retrieve table fields for the current table
                        Dim fieldList As New List(Of String)
                        ' The name is passed as @TableName instead of being concatenated, so names
                        ' with quotes need no escaping. The filter is by name only, so a name
                        ' shared by two schemas collects the columns of both. A name listed twice
                        ' is simply written again through the dictionary indexer, so no
                        ' duplicate-key exception occurs.
                        Dim fieldQuery As String = "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @TableName ORDER BY ORDINAL_POSITION"

                        ' Execute the query and retrieve the fields into a list
                        Using fieldCommand As New SqlCommand(fieldQuery, connection)
                            fieldCommand.Parameters.AddWithValue("@TableName", tableName)

                            Using reader As SqlDataReader = fieldCommand.ExecuteReader()
                                While reader.Read()
                                    fieldList.Add(reader("COLUMN_NAME").ToString())
                                End While
                            End Using
                        End Using

                        ' Add the table fields to the dictionary
                        tableFieldsDict(tableName) = fieldList
                    Next
                End Using
            End Using
        Catch ex As Exception
            ' Handle the exception here (e.g., log, display error message)
            MessageBox.Show($"Error fetching table fields: {ex.Message}", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

        Return tableFieldsDict
    End Function
    ''' <summary>
    ''' Reads the sorted base-table names on the connection it is given, which must already be open;
    ''' it does not close that connection. An error shows a message and yields the names read before
    ''' the failure.
    ''' </summary>
    Private Function GetTableNames(connection As SqlConnection) As List(Of String)
        Dim tableNames As New List(Of String)()

        Try
            ' Query to retrieve the table names
            Dim tableQuery As String = "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE' ORDER BY TABLE_NAME"

            ' Execute the query and retrieve the table names into a list
            Using command As New SqlCommand(tableQuery, connection)
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        tableNames.Add(reader("TABLE_NAME").ToString())
                    End While
                End Using
            End Using

        Catch ex As Exception
            ' Handle the exception here (e.g., log, display error message)
            MessageBox.Show($"Error fetching table names: {ex.Message}", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

        Return tableNames
    End Function

    ''' <summary>
    ''' Ctrl+A selects every data cell, from row 1, column 1, to the last row and column, leaving
    ''' out the fixed header row and column 0. With 10 data rows and 5 data columns, Rows.Count is
    ''' 11 and Cols.Count is 6, so the range covers rows 1–10 and columns 1–5.
    ''' </summary>
    Private Sub flxResults_KeyDown(sender As Object, e As KeyEventArgs) Handles flxResults.KeyDown
        If e.KeyCode = Keys.A AndAlso e.Control Then
            Try
                ' GetCellRange takes top row, left column, bottom row and right column, in that
                ' order.
                Dim rngTemp As CellRange = flxResults.GetCellRange(1, 1, flxResults.Rows.Count - 1, flxResults.Cols.Count - 1)
                flxResults.Select(rngTemp, True)
            Catch ex As Exception
                ' Failures are written only to the console; the user sees nothing.
                Console.WriteLine(ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Overwrites personal and identifying data across the database with placeholder values once
    ''' the user types the confirmation phrase. The reply is lowercased before comparing, so any
    ''' capitalisation passes, but extra spaces do not. Any other reply, including cancelling, does
    ''' nothing. On success the application ends.
    ''' </summary>
    Private Sub ddScramble_Click(sender As Object, e As EventArgs) Handles ddScramble.Click
        ' Show an input dialog asking the user to type in the phrase
        Dim userInput As String = InputBox($"Please Type in the phrase below to proceed, this is irreversible and will cause loss of data: {vbCrLf} I wish to scramble this database", "Scramble Database")

        ' Check if the user input matches the specific phrase
        If userInput.ToLower = "i wish to scramble this database" Then
            ' The script runs as one batch, with the database name as its only format argument. It
            ' first sets fixed values in sys_info and in the employee address, phone, email, bank
            ' and birth-date columns. These updates have no WHERE, so every row gets the same
            ' value. SSNs are copied without dashes into #temp_ssns, keyed by empl_autoinc_key,
            ' and the digits after the first are swapped in pairs: 123456789 becomes 132547698.
            ' Where results repeat, every row after the first in a group has its last character
            ' recomputed from its character code and the row number, and % 10 + 48 keeps it a
            ' digit.
            Try
                ' Change cursor to a wait cursor
                Cursor.Current = Cursors.WaitCursor
                ' Update SQL command text for each table
                Dim commandText As String = String.Format("-- Sys Info update
                                update sys_info set sysi_name = 'CYBELIO Workshop'
                                update sys_info set sysi_district = '123'
								update sys_info set sysi_addr1 = '100 Sample Street'
                                update sys_info set sysi_addr2 = ''
								update sys_info set sysi_city = 'Sampleton'
								update sys_info set SYSI_zip_code = '12345'
                                Update sys_info set coun_num = '50'
                                update sys_info set sysi_w2_contact_email = 'workshop@vendor.example'
                                update sys_info set sysi_w2_pin = '123a45bc'
                                Update sys_info set sysi_w2_contact_name = 'Pat Sample'
                                update sys_info set sysi_w2_contact_phone = '(555)123-4567'
                                update sys_info set sysi_treasury_sw = 0
								update sys_info set sysi_smtp_from = 'workshop@vendor.example'
								update sys_info set SYSI_FriendlyName = 'CYBELIO Workshop'
								update sys_info set SYSI_Email_Addr = 'workshop@vendor.example'


                                update empl_recs set empl_addr = '1234 N. Road'
                                update empl_recs set empl_city = ' York Town'
                                update empl_recs set empl_zip_code = '74123'
                                update empl_recs set empl_phone1 = '(555) 765-4321'
                                update empl_recs set empl_phone2 = '(555) 123-4567'
                                update pyrl_email set peml_email = 'workshop@vendor.example'
                                update pyrl_email set peml_displayname = 'CYBELIO Workshops'
                                update empl_private set empv_dd_acctname1 = 'Bank of the Plains'
                                update empl_private set empv_birth_date = '1941-07-10 00:00:00'
                                update empl_private set empv_dd_acctnum1 = '987654321'
                                update empl_private set empv_dd_transnum1 = '543219876'

                                -- Create a temporary table to hold the scrambled SSNs
                                -- Create a temporary table to hold the original and scrambled SSNs
                                CREATE TABLE #temp_ssns (
                                    empl_autoinc_key INT PRIMARY KEY,
                                    original_ssn CHAR(9),
                                    scrambled_ssn CHAR(9)
                                );

                                -- Insert the original SSNs into the temporary table without dashes
                                INSERT INTO #temp_ssns (empl_autoinc_key, original_ssn)
                                SELECT empl_autoinc_key, REPLACE(empl_ssn, '-', '')
                                FROM empl_recs;

                                -- Scramble the SSNs ensuring correct length
                                UPDATE #temp_ssns
                                SET scrambled_ssn = 
                                    SUBSTRING(original_ssn, 1, 1) + 
                                    SUBSTRING(original_ssn, 3, 1) +
                                    SUBSTRING(original_ssn, 2, 1) +
                                    SUBSTRING(original_ssn, 5, 1) +
                                    SUBSTRING(original_ssn, 4, 1) +
                                    SUBSTRING(original_ssn, 7, 1) +
                                    SUBSTRING(original_ssn, 6, 1) +
                                    SUBSTRING(original_ssn, 9, 1) +
                                    SUBSTRING(original_ssn, 8, 1);

                                -- Ensure the scrambled SSNs are unique
                                WITH CTE AS (
                                    SELECT empl_autoinc_key, scrambled_ssn, 
                                           ROW_NUMBER() OVER (PARTITION BY scrambled_ssn ORDER BY NEWID()) AS rn
                                    FROM #temp_ssns
                                )
                                UPDATE t
                                SET t.scrambled_ssn = 
                                    CASE 
                                        WHEN c.rn = 1 THEN c.scrambled_ssn 
                                        ELSE LEFT(c.scrambled_ssn, 8) + CHAR((ASCII(RIGHT(c.scrambled_ssn, 1)) + c.rn) % 10 + 48)
                                    END
                                FROM #temp_ssns t
                                JOIN CTE c ON t.empl_autoinc_key = c.empl_autoinc_key
                                WHERE c.rn > 1;

                                -- Update the original table with scrambled SSNs without dashes
                                UPDATE e
                                SET e.empl_ssn = t.scrambled_ssn
                                FROM empl_recs e
                                JOIN #temp_ssns t ON e.empl_autoinc_key = t.empl_autoinc_key;

                                -- Drop the temporary table
                                DROP TABLE #temp_ssns;

                                update sys_info set sysi_logo = ''
                                Update sys_info set sysi_logo = ''

                                    update v set VEND_tax_idnum = empl_ssn from vend_info v, empl_recs e where e.VEND_id_num = v.VEND_id_num



                                DECLARE @GuyNames TABLE (FirstName varchar(20))
                                DECLARE @GalNames TABLE (FirstName varchar(20))
                                DECLARE @LastNames TABLE (LastName varchar(20))
                                DECLARE @NewNames TABLE (EmpKey int, FirstName varchar(20), LastName varchar(30), Sex char(1))

                                SET NOCOUNT ON

                                INSERT @GuyNames(FirstName)
                                SELECT 'Adam' UNION ALL
                                SELECT 'Adrian' UNION ALL
                                SELECT 'Alan' UNION ALL
                                SELECT 'Alexander' UNION ALL
                                SELECT 'Andrew' UNION ALL
                                SELECT 'Anthony' UNION ALL
                                SELECT 'Austin' UNION ALL
                                SELECT 'Benjamin' UNION ALL
                                SELECT 'Blake' UNION ALL
                                SELECT 'Boris' UNION ALL
                                SELECT 'Brandon' UNION ALL
                                SELECT 'Brian' UNION ALL
                                SELECT 'Cameron' UNION ALL
                                SELECT 'Carl' UNION ALL
                                SELECT 'Charles' UNION ALL
                                SELECT 'Christian' UNION ALL
                                SELECT 'Christopher' UNION ALL
                                SELECT 'Colin' UNION ALL
                                SELECT 'Connor' UNION ALL
                                SELECT 'Dan' UNION ALL
                                SELECT 'David' UNION ALL
                                SELECT 'Dominic' UNION ALL
                                SELECT 'Dylan' UNION ALL
                                SELECT 'Edward' UNION ALL
                                SELECT 'Eric' UNION ALL
                                SELECT 'Evan' UNION ALL
                                SELECT 'Frank' UNION ALL
                                SELECT 'Gavin' UNION ALL
                                SELECT 'Gordon' UNION ALL
                                SELECT 'Harry' UNION ALL
                                SELECT 'Ian' UNION ALL
                                SELECT 'Isaac' UNION ALL
                                SELECT 'Jack' UNION ALL
                                SELECT 'Jacob' UNION ALL
                                SELECT 'Jake' UNION ALL
                                SELECT 'James' UNION ALL
                                SELECT 'Jason' UNION ALL
                                SELECT 'Joe' UNION ALL
                                SELECT 'John' UNION ALL
                                SELECT 'Jonathan' UNION ALL
                                SELECT 'Joseph' UNION ALL
                                SELECT 'Joshua' UNION ALL
                                SELECT 'Julian' UNION ALL
                                SELECT 'Justin' UNION ALL
                                SELECT 'Keith' UNION ALL
                                SELECT 'Kevin' UNION ALL
                                SELECT 'Leonard' UNION ALL
                                SELECT 'Liam' UNION ALL
                                SELECT 'Lucas' UNION ALL
                                SELECT 'Luke' UNION ALL
                                SELECT 'Matt' UNION ALL
                                SELECT 'Max' UNION ALL
                                SELECT 'Michael' UNION ALL
                                SELECT 'Nathan' UNION ALL
                                SELECT 'Neil' UNION ALL
                                SELECT 'Nicholas' UNION ALL
                                SELECT 'Oliver' UNION ALL
                                SELECT 'Owen' UNION ALL
                                SELECT 'Paul' UNION ALL
                                SELECT 'Peter' UNION ALL
                                SELECT 'Phil' UNION ALL
                                SELECT 'Piers' UNION ALL
                                SELECT 'Richard' UNION ALL
                                SELECT 'Robert' UNION ALL
                                SELECT 'Ryan' UNION ALL
                                SELECT 'Sam' UNION ALL
                                SELECT 'Sean' UNION ALL
                                SELECT 'Sebastian' UNION ALL
                                SELECT 'Simon' UNION ALL
                                SELECT 'Stephen' UNION ALL
                                SELECT 'Steven' UNION ALL
                                SELECT 'Stewart' UNION ALL
                                SELECT 'Thomas' UNION ALL
                                SELECT 'Tim' UNION ALL
                                SELECT 'Trevor' UNION ALL
                                SELECT 'Victor' UNION ALL
                                SELECT 'Warren' UNION ALL
                                SELECT 'William'

                                INSERT @GalNames(FirstName)
                                SELECT 'Abigail' UNION ALL
                                SELECT 'Alexandra' UNION ALL
                                SELECT 'Alison' UNION ALL
                                SELECT 'Amanda' UNION ALL
                                SELECT 'Amelia' UNION ALL
                                SELECT 'Amy' UNION ALL
                                SELECT 'Andrea' UNION ALL
                                SELECT 'Angela' UNION ALL
                                SELECT 'Anna' UNION ALL
                                SELECT 'Anne' UNION ALL
                                SELECT 'Audrey' UNION ALL
                                SELECT 'Ava' UNION ALL
                                SELECT 'Bella' UNION ALL
                                SELECT 'Bernadette' UNION ALL
                                SELECT 'Carol' UNION ALL
                                SELECT 'Caroline' UNION ALL
                                SELECT 'Carolyn' UNION ALL
                                SELECT 'Chloe' UNION ALL
                                SELECT 'Claire' UNION ALL
                                SELECT 'Deirdre' UNION ALL
                                SELECT 'Diana' UNION ALL
                                SELECT 'Diane' UNION ALL
                                SELECT 'Donna' UNION ALL
                                SELECT 'Dorothy' UNION ALL
                                SELECT 'Elizabeth' UNION ALL
                                SELECT 'Ella' UNION ALL
                                SELECT 'Emily' UNION ALL
                                SELECT 'Emma' UNION ALL
                                SELECT 'Faith' UNION ALL
                                SELECT 'Felicity' UNION ALL
                                SELECT 'Fiona' UNION ALL
                                SELECT 'Gabrielle' UNION ALL
                                SELECT 'Grace' UNION ALL
                                SELECT 'Hannah' UNION ALL
                                SELECT 'Heather' UNION ALL
                                SELECT 'Irene' UNION ALL
                                SELECT 'Jan' UNION ALL
                                SELECT 'Jane' UNION ALL
                                SELECT 'Jasmine' UNION ALL
                                SELECT 'Jennifer' UNION ALL
                                SELECT 'Jessica' UNION ALL
                                SELECT 'Joan' UNION ALL
                                SELECT 'Joanne' UNION ALL
                                SELECT 'Julia' UNION ALL
                                SELECT 'Karen' UNION ALL
                                SELECT 'Katherine' UNION ALL
                                SELECT 'Kimberly' UNION ALL
                                SELECT 'Kylie' UNION ALL
                                SELECT 'Lauren' UNION ALL
                                SELECT 'Leah' UNION ALL
                                SELECT 'Lillian' UNION ALL
                                SELECT 'Lily' UNION ALL
                                SELECT 'Lisa' UNION ALL
                                SELECT 'Madeleine' UNION ALL
                                SELECT 'Maria' UNION ALL
                                SELECT 'Mary' UNION ALL
                                SELECT 'Megan' UNION ALL
                                SELECT 'Melanie' UNION ALL
                                SELECT 'Michelle' UNION ALL
                                SELECT 'Molly' UNION ALL
                                SELECT 'Natalie' UNION ALL
                                SELECT 'Nicola' UNION ALL
                                SELECT 'Olivia' UNION ALL
                                SELECT 'Penelope' UNION ALL
                                SELECT 'Pippa' UNION ALL
                                SELECT 'Rachel' UNION ALL
                                SELECT 'Rebecca' UNION ALL
                                SELECT 'Rose' UNION ALL
                                SELECT 'Ruth' UNION ALL
                                SELECT 'Sally' UNION ALL
                                SELECT 'Samantha' UNION ALL
                                SELECT 'Sarah' UNION ALL
                                SELECT 'Sonia' UNION ALL
                                SELECT 'Sophie' UNION ALL
                                SELECT 'Stephanie' UNION ALL
                                SELECT 'Sue' UNION ALL
                                SELECT 'Theresa' UNION ALL
                                SELECT 'Tracey' UNION ALL
                                SELECT 'Una' UNION ALL
                                SELECT 'Vanessa' UNION ALL
                                SELECT 'Victoria' UNION ALL
                                SELECT 'Virginia' UNION ALL
                                SELECT 'Wanda' UNION ALL
                                SELECT 'Wendy' UNION ALL
                                SELECT 'Yvonne' UNION ALL
                                SELECT 'Zoe'

                                INSERT @LastNames(LastName)
                                SELECT 'Allan' UNION ALL
                                SELECT 'Alsop' UNION ALL
                                SELECT 'Anderson' UNION ALL
                                SELECT 'Arnold' UNION ALL
                                SELECT 'Avery' UNION ALL
                                SELECT 'Bailey' UNION ALL
                                SELECT 'Baker' UNION ALL
                                SELECT 'Ball' UNION ALL
                                SELECT 'Bell' UNION ALL
                                SELECT 'Berry' UNION ALL
                                SELECT 'Black' UNION ALL
                                SELECT 'Blake' UNION ALL
                                SELECT 'Bond' UNION ALL
                                SELECT 'Bower' UNION ALL
                                SELECT 'Brown' UNION ALL
                                SELECT 'Buckland' UNION ALL
                                SELECT 'Burgess' UNION ALL
                                SELECT 'Butler' UNION ALL
                                SELECT 'Cameron' UNION ALL
                                SELECT 'Campbell' UNION ALL
                                SELECT 'Carr' UNION ALL
                                SELECT 'Chapman' UNION ALL
                                SELECT 'Churchill' UNION ALL
                                SELECT 'Clark' UNION ALL
                                SELECT 'Clarkson' UNION ALL
                                SELECT 'Coleman' UNION ALL
                                SELECT 'Cornish' UNION ALL
                                SELECT 'Davidson' UNION ALL
                                SELECT 'Davies' UNION ALL
                                SELECT 'Dickens' UNION ALL
                                SELECT 'Dowd' UNION ALL
                                SELECT 'Duncan' UNION ALL
                                SELECT 'Dyer' UNION ALL
                                SELECT 'Edmunds' UNION ALL
                                SELECT 'Ellison' UNION ALL
                                SELECT 'Ferguson' UNION ALL
                                SELECT 'Fisher' UNION ALL
                                SELECT 'Forsyth' UNION ALL
                                SELECT 'Fraser' UNION ALL
                                SELECT 'Gibson' UNION ALL
                                SELECT 'Gill' UNION ALL
                                SELECT 'Glover' UNION ALL
                                SELECT 'Graham' UNION ALL
                                SELECT 'Grant' UNION ALL
                                SELECT 'Gray' UNION ALL
                                SELECT 'Greene' UNION ALL
                                SELECT 'Hamilton' UNION ALL
                                SELECT 'Hardacre' UNION ALL
                                SELECT 'Harris' UNION ALL
                                SELECT 'Hart' UNION ALL
                                SELECT 'Hemmings' UNION ALL
                                SELECT 'Henderson' UNION ALL
                                SELECT 'Hill' UNION ALL
                                SELECT 'Hodges' UNION ALL
                                SELECT 'Howard' UNION ALL
                                SELECT 'Hudson' UNION ALL
                                SELECT 'Hughes' UNION ALL
                                SELECT 'Hunter' UNION ALL
                                SELECT 'Ince' UNION ALL
                                SELECT 'Jackson' UNION ALL
                                SELECT 'James' UNION ALL
                                SELECT 'Johnston' UNION ALL
                                SELECT 'Jones' UNION ALL
                                SELECT 'Kelly' UNION ALL
                                SELECT 'Kerr' UNION ALL
                                SELECT 'King' UNION ALL
                                SELECT 'Knox' UNION ALL
                                SELECT 'Lambert' UNION ALL
                                SELECT 'Langdon' UNION ALL
                                SELECT 'Lawrence' UNION ALL
                                SELECT 'Lee' UNION ALL
                                SELECT 'Lewis' UNION ALL
                                SELECT 'Lyman' UNION ALL
                                SELECT 'MacDonald' UNION ALL
                                SELECT 'Mackay' UNION ALL
                                SELECT 'Mackenzie' UNION ALL
                                SELECT 'MacLeod' UNION ALL
                                SELECT 'Manning' UNION ALL
                                SELECT 'Marshall' UNION ALL
                                SELECT 'Martin' UNION ALL
                                SELECT 'Mathis' UNION ALL
                                SELECT 'May' UNION ALL
                                SELECT 'McDonald' UNION ALL
                                SELECT 'McLean' UNION ALL
                                SELECT 'McGrath' UNION ALL
                                SELECT 'Metcalfe' UNION ALL
                                SELECT 'Miller' UNION ALL
                                SELECT 'Mills' UNION ALL
                                SELECT 'Mitchell' UNION ALL
                                SELECT 'Morgan' UNION ALL
                                SELECT 'Morrison' UNION ALL
                                SELECT 'Murray' UNION ALL
                                SELECT 'Nash' UNION ALL
                                SELECT 'Newman' UNION ALL
                                SELECT 'Nolan' UNION ALL
                                SELECT 'North' UNION ALL
                                SELECT 'Ogden' UNION ALL
                                SELECT 'Oliver' UNION ALL
                                SELECT 'Paige' UNION ALL
                                SELECT 'Parr' UNION ALL
                                SELECT 'Parsons' UNION ALL
                                SELECT 'Paterson' UNION ALL
                                SELECT 'Payne' UNION ALL
                                SELECT 'Peake' UNION ALL
                                SELECT 'Peters' UNION ALL
                                SELECT 'Piper' UNION ALL
                                SELECT 'Poole' UNION ALL
                                SELECT 'Powell' UNION ALL
                                SELECT 'Pullman' UNION ALL
                                SELECT 'Quinn' UNION ALL
                                SELECT 'Rampling' UNION ALL
                                SELECT 'Randall' UNION ALL
                                SELECT 'Rees' UNION ALL
                                SELECT 'Reid' UNION ALL
                                SELECT 'Roberts' UNION ALL
                                SELECT 'Robertson' UNION ALL
                                SELECT 'Ross' UNION ALL
                                SELECT 'Russell' UNION ALL
                                SELECT 'Rutherford' UNION ALL
                                SELECT 'Sanderson' UNION ALL
                                SELECT 'Scott' UNION ALL
                                SELECT 'Sharp' UNION ALL
                                SELECT 'Short' UNION ALL
                                SELECT 'Simpson' UNION ALL
                                SELECT 'Skinner' UNION ALL
                                SELECT 'Slater' UNION ALL
                                SELECT 'Smith' UNION ALL
                                SELECT 'Springer' UNION ALL
                                SELECT 'Stewart' UNION ALL
                                SELECT 'Sutherland' UNION ALL
                                SELECT 'Taylor' UNION ALL
                                SELECT 'Terry' UNION ALL
                                SELECT 'Thomson' UNION ALL
                                SELECT 'Tucker' UNION ALL
                                SELECT 'Turner' UNION ALL
                                SELECT 'Underwood' UNION ALL
                                SELECT 'Vance' UNION ALL
                                SELECT 'Vaughan' UNION ALL
                                SELECT 'Walker' UNION ALL
                                SELECT 'Wallace' UNION ALL
                                SELECT 'Walsh' UNION ALL
                                SELECT 'Watson' UNION ALL
                                SELECT 'Welch' UNION ALL
                                SELECT 'White' UNION ALL
                                SELECT 'Wilkins' UNION ALL
                                SELECT 'Wilson' UNION ALL
                                SELECT 'Wright' UNION ALL
                                SELECT 'Young'

                                DECLARE @EmpKey int=-1,
                                        @EmpKeyMax int

                                SELECT @EmpKeyMax=MAX(EMPL_autoinc_key) FROM EMPL_RECS

                                WHILE @EmpKey < @EmpKeyMax
                                BEGIN
                                    SELECT @EmpKey = MIN(EMPL_autoinc_key) FROM EMPL_RECS WHERE EMPL_autoinc_key > @EmpKey

                                    INSERT @NewNames(EmpKey, FirstName, LastName, Sex)
                                        SELECT
                                            er.EMPL_autoinc_key,
                                            CASE WHEN er.EMPL_sex='M' THEN
                                                (select top 1 FirstName from @GuyNames order by NEWID())
                                                ELSE
                                                (select top 1 FirstName from @GalNames order by NEWID())
                                            END as NewFirstName,
                                            (select top 1 LastName from @LastNames order by NEWID()) as NewLastName,
                                            er.EMPL_sex
                                        FROM
                                            EMPL_RECS er
                                        WHERE
                                            er.EMPL_autoinc_key = @EmpKey
                                END

                                SET NOCOUNT OFF

                                UPDATE er
                                SET er.EMPL_fname = UPPER(nn.FirstName),
                                    er.EMPL_lname = UPPER(nn.LastName)
                                FROM
                                    EMPL_RECS er
                                    JOIN @NewNames nn on nn.EmpKey=er.EMPL_autoinc_key

                                --Updates checks table payee for payroll checks
                                update c set 
                                    CHKS_payee_name = (
                                        select EMPL_fname + ' ' + isnull(EMPL_mi, '') + ' ' + EMPL_lname 
                                        from vend_info v, empl_recs e 
                                        where v.VEND_id_num = c.CHKS_vend_id_num and e.VEND_id_num = v.VEND_id_num
                                    ),
                                    CHKS_addr_line1 = (
                                        select e.EMPL_addr
                                        from vend_info v, empl_recs e 
                                        where v.VEND_id_num = c.CHKS_vend_id_num and e.VEND_id_num = v.VEND_id_num
                                    ),
                                    CHKS_addr_line2 = (
                                        select e.EMPL_city + ', ' + e.EMPL_state + ' ' + e.EMPL_zip_code
                                        from vend_info v, empl_recs e 
                                        where v.VEND_id_num = c.CHKS_vend_id_num and e.VEND_id_num = v.VEND_id_num
                                    )

                                from 
                                    checks c 
                                where 
                                    c.chks_fisyr = (select SYSI_fisyr from sys_info) 
                                    and c.orig_code = 'PR'
                                    and c.CHKS_vend_id_num in (select vend_id_num from empl_recs)



                                update vend_info set vend_name = (select empl_lname + ', ' + empl_fname + ' ' + isnull(empl_mi, '') from empl_recs where empl_recs.vend_id_num = vend_info.vend_id_num)
                                where ORIG_code = 'PR' and vend_id_num in (select VEND_id_num from empl_recs);


								DECLARE @tablename NVARCHAR(128)
								DECLARE @constraintName VARCHAR(50)
								DECLARE @query NVARCHAR(256)
								DECLARE @dbname VARCHAR(50)

								set @dbname = '{0}';

								DECLARE db_cursor CURSOR FOR
								SELECT CONSTRAINT_NAME From INFORMATION_SCHEMA.TABLE_CONSTRAINTS c where constraint_name like '%sys_info%' and constraint_type = 'FOREIGN KEY'

								OPEN db_cursor

								FETCH NEXT FROM db_cursor INTO @constraintName

								WHILE @@FETCH_STATUS = 0
								BEGIN
									set @tablename = (select table_name from  INFORMATION_SCHEMA.TABLE_CONSTRAINTS c where CONSTRAINT_NAME = @constraintName)


									set @query = 'ALTER TABLE  ' + @tablename + ' DROP CONSTRAINT  ' + @constraintName
									EXEC (@query)

									IF @@ERROR <> 0
									BEGIN
										PRINT 'Failed to update school number on table: ' + @tablename
									END

									FETCH NEXT FROM db_cursor INTO @constraintName
								END

								CLOSE db_cursor
								DEALLOCATE db_cursor

								--Update all tables that have sys_id_num column to new value
								DECLARE db_cursor CURSOR FOR
								SELECT TABLE_NAME FROM INFORMATION_SCHEMA.Columns where COLUMN_NAME = 'sysi_id_num'
								update sys_info set sysi_id_num = 1
								OPEN db_cursor

								FETCH NEXT FROM db_cursor INTO @tablename

								WHILE @@FETCH_STATUS = 0
								BEGIN
									SET @query = 'USE ' + QUOTENAME(@dbname) + ';update ' + @tablename + ' set sysi_id_num = 1;'
									EXEC (@query)

									IF @@ERROR <> 0
									BEGIN
										PRINT 'Failed to update school number on table: ' + @tablename
									END

									FETCH NEXT FROM db_cursor INTO @tablename
								END

								CLOSE db_cursor
								DEALLOCATE db_cursor", Replace(GlobalVars.DBName, "'", "''"))


                ' Execute the command
                Using g_Data As DataAccess = New DataAccess(logger)
                    ' The script next copies the new SSNs into vend_info.VEND_tax_idnum for linked
                    ' vendors. It then walks the EMPL_RECS keys in ascending order. For each
                    ' employee it picks a random first name, from the list for EMPL_sex 'M' or
                    ' from the other list, and a random last name, each by ORDER BY NEWID(), and
                    ' writes them back in upper case. Payroll check payees, address lines for the
                    ' current fiscal year, and payroll vendor names in the form LAST, FIRST MI are
                    ' then rebuilt from the renamed employees, so those updates must follow the
                    ' renaming.
                    lblTotalRecords.Text = "Executing command..."
                    ' Last, the script drops foreign keys whose names contain sys_info. It then
                    ' sets sysi_id_num to 1 in every table with that column, running each UPDATE
                    ' as dynamic SQL prefixed by a USE of the quoted database name. That name
                    ' comes from String.Format with single quotes doubled, so a name Test'DB
                    ' arrives as 'Test''DB'. Because the whole script is a format string, any
                    ' brace added to it must be doubled. Dropping the keys first means a key still
                    ' tied to sysi_id_num cannot reject the per-table updates.
                    g_Data.ExecuteCommand(commandText, Nothing, 1800)
                    lblTotalRecords.Text = "Command executed successfully."
                End Using
                ' End stops execution abruptly right after this message. No further Visual Basic
                ' code runs, including Dispose calls and form closing handlers.
                MessageBox.Show("Database successfully scrambled, trends will now shut down.")
                End

            Catch ex As Exception
                ' The application ends only on success, so a failed run leaves the form open and
                ' shows the error.
                btnSaveResultsToFile.Enabled = False
                lblTotalRecords.Text = "Total Records: 0)"
                ' The label is reset and Save disabled, but the grids keep whatever result they
                ' showed before.
                MessageBox.Show($"Unable to execute query: {ex.Message}")
            Finally
                ' Regardless of whether there was an exception or not, set the cursor back to the default
                Cursor.Current = Cursors.Default
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Rebuilds and then reorganizes every index of each user table listed in sys.tables, one table
    ''' at a time, through dynamic ALTER INDEX statements. Me.Cursor is used rather than
    ''' Cursor.Current, so the wait cursor stays for as long as the command blocks, and Finally
    ''' restores it even after a failure. Errors are shown with ex.ToString, which includes the
    ''' stack trace.
    ''' </summary>
    Private Sub ddReindex_Click(sender As Object, e As EventArgs) Handles ddReindex.Click
        Try
            Using g_Data As DataAccess = New DataAccess(logger)
                Me.Cursor = Cursors.WaitCursor
                Dim queryText As String
                ' The temp table is new and its IDENTITY starts at 1, so after the insert
                ' SCOPE_IDENTITY equals the number of tables, and the loop visits IDs 1 to that
                ' count. For example, 40 user tables give IDs 1–40 and a @rowCount of 40. With no
                ' user tables, no identity is generated, SCOPE_IDENTITY is NULL and the loop does
                ' not run.
                queryText = "
                SET NOCOUNT ON; --declare variables here
                DECLARE @i INT, -- iterator
                    @rowCount INT, --–row counter
                    @FiscalYear decimal(5), 
		            @tableName varchar(255), 
		            @ErrorMessage varchar(2000), 
		            @ErrorSeverity tinyint, 
		            @ErrorState tinyint,
		            @CMD NVARCHAR(1000)
		
                CREATE TABLE #tempTable (
                [tableName] varchar(255) not null default '',
                [ID] int IDENTITY(1, 1) NOT NULL);

                INSERT INTO #tempTable(tableName)
                select name from sys.tables where type = 'U'

                SET @i=1 --count number of rows
                SET @rowCount=SCOPE_IDENTITY()/* Its better to add index in at one time after insert. It is always faster than to update the index as you write into the temp table. */
                CREATE CLUSTERED INDEX idx_tmp
                ON #tempTable(ID)
                WITH FILLFACTOR=100 --LOOP UNTIL RECORDS ARE AVAILABLE.
                WHILE @i<=@rowCount BEGIN --BEGIN TRY
                    SELECT @tableName = tableName
                    FROM #tempTable
                    WHERE ID=@i
			            execute('ALTER INDEX ALL ON ' + @tableName + ' REBUILD')
			            execute('ALTER INDEX ALL ON ' + @tableName + ' REORGANIZE')
		            SET @i=@i+1 --–-- incremental
                END
                DROP TABLE #tempTable"

                g_Data.ExecuteCommand(queryText, Nothing, 1200)
                MsgBox("Reindex all completed.")

            End Using
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Deletes duplicate rows from Trtmt_Eyear_Prat, where duplicates share fiscal year, employee
    ''' key, Prat key, Treyer key, type and hours. In each group the row with the lowest
    ''' TReyPR_autoinc_key gets rn 1 and stays; the others are removed, up to 100000 per pass, until
    ''' a pass deletes nothing. For example, 250000 extra rows take passes of 100000, 100000 and
    ''' 50000, then a final pass of 0.
    ''' </summary>
    Private Sub trsDup_Click(sender As Object, e As EventArgs) Handles TRSDup.Click
        Try
            Using g_Data As DataAccess = New DataAccess(logger)
                Me.Cursor = Cursors.WaitCursor
                ' The purge loop is held in @sqlCommand and run through sp_executesql, so its
                ' variables and CTE live in that inner batch. Any single quote added inside it
                ' would need doubling.
                Dim queryText As String = "
                DECLARE @sqlCommand NVARCHAR(MAX);

                SET @sqlCommand = N'
                DECLARE @BatchSize INT = 100000; -- Number of rows to delete per batch
                DECLARE @RowsAffected INT = 1;

                WHILE @RowsAffected > 0
                BEGIN
                    ;WITH DuplicateRecords AS (
                        SELECT 
                            TReyPR_autoinc_key,
                            ROW_NUMBER() OVER (
                                PARTITION BY TreyPR_Fisyr, Empl_autoinc_key, Prat_autoinc_key, TReyer_Autoinc_key, TReyPR_Type, TReyPR_Hours 
                                ORDER BY TReyPR_autoinc_key
                            ) AS rn
                        FROM 
                            [dbo].[Trtmt_Eyear_Prat]
                    )
                    DELETE TOP (@BatchSize) 
                    FROM [dbo].[Trtmt_Eyear_Prat]
                    WHERE TReyPR_autoinc_key IN (
                        SELECT TReyPR_autoinc_key 
                        FROM DuplicateRecords 
                        WHERE rn > 1
                    );

                    SET @RowsAffected = @@ROWCOUNT; -- Check the number of rows deleted in the last operation
                END;
                ';

                EXEC sp_executesql @sqlCommand"

                g_Data.ExecuteCommand(queryText, Nothing, 1200)
                MsgBox("TRS Duplicate remove completed.")

            End Using
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Lists physical statistics for every index in the current database in SAMPLED mode, ordered
    ''' by page count and then fragmentation, both descending. The result is bound to both grids the
    ''' same way a SELECT run from the editor is shown.
    ''' </summary>
    Private Sub ddCheckFrag_Click(sender As Object, e As EventArgs) Handles ddCheckFrag.Click
        Try

            ' Change cursor to a wait cursor
            Cursor.Current = Cursors.WaitCursor
            Dim sqlResult As DataTable
            Dim queryText As String = "SELECT OBJECT_SCHEMA_NAME(ips.object_id) AS schema_name,
                           OBJECT_NAME(ips.object_id) AS object_name,
                           i.name AS index_name,
                           i.type_desc AS index_type,
                           ips.avg_fragmentation_in_percent,
                           ips.avg_page_space_used_in_percent,
                           ips.page_count,
                           ips.alloc_unit_type_desc
                    FROM sys.dm_db_index_physical_stats(DB_ID(), default, default, default, 'SAMPLED') AS ips
                    INNER JOIN sys.indexes AS i 
                    ON ips.object_id = i.object_id
                       AND
                       ips.index_id = i.index_id
                    ORDER BY page_count DESC,avg_fragmentation_in_percent DESC;"
            Using g_Data As DataAccess = New DataAccess(logger)

                If queryText.ToLower.StartsWith("select") Then
                    lblTotalRecords.Text = "Fetching data..."
                    sqlResult = g_Data.GetDataTable(queryText, Nothing, 1800)
                    ' Save is offered only when the result has rows; the exported text comes from
                    ' dgvQuery.
                    btnSaveResultsToFile.Enabled = sqlResult.Rows.Count > 0

                    dgvQuery.DataSource = Nothing
                    dgvQuery.DataSource = sqlResult
                    dgvQuery.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader
                    dgvQuery.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

                    flxResults.DataSource = Nothing
                    flxResults.DataSource = sqlResult

                    flxResults.AutoSizeRows()
                    flxResults.AutoSizeCols()

                    ' Column 0 of the FlexGrid is its fixed row-header column; hiding it leaves
                    ' only the data columns visible.
                    flxResults.Cols(0).Visible = False

                    ' The count is the DataTable's row count, so the fixed header row of
                    ' flxResults is not included.
                    lblTotalRecords.Text = $"Total Records: {sqlResult.Rows.Count}"
                Else
                    lblTotalRecords.Text = "Executing command..."
                    g_Data.ExecuteCommand(queryText, Nothing, 1800)
                    lblTotalRecords.Text = "Command executed successfully."
                End If
            End Using
        Catch ex As Exception
            ' Save is disabled even though the grids still show the previous result.
            btnSaveResultsToFile.Enabled = False
            lblTotalRecords.Text = "Total Records: 0)"
            MessageBox.Show($"Unable to execute query: {ex.Message}")
        Finally
            ' Regardless of whether there was an exception or not, set the cursor back to the default
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Runs the editor text, or its selection, as a list of statements split on ';', executed in
    ''' order within one button press. The first failure stops the rest, and statements that already
    ''' ran keep their effects. For example, 'UPDATE t SET a = 1; SELECT * FROM t; SELECT * FROM u'
    ''' runs the update, shows t, then replaces the grids with u, so only the last SELECT's rows
    ''' stay visible.
    ''' </summary>
    Private Sub c1SplitExecute_Click(sender As Object, e As EventArgs) Handles c1SplitExecute.Click
        Try
            ' Change cursor to a wait cursor
            Cursor.Current = Cursors.WaitCursor

            ' Reassigned for each SELECT in the list; only the last one stays bound to the grids.
            Dim sqlResult As DataTable
            Dim queryText As String = control.Content.Text
            ' Check if there's a selected text in the queryText
            Dim selStart As Integer = control.SelectionStart()
            ' Both values are read from the WPF editor at the moment of the click or the Execute
            ' event.
            Dim selLength As Integer = control.SelectionLength()
            ' The selection is used only when it lies wholly inside queryText; otherwise the whole
            ' editor text runs. Line breaks inside a selection are kept, so a -- comment ends with
            ' its line.
            If selStart >= 0 AndAlso selStart < queryText.Length AndAlso selLength > 0 AndAlso selStart + selLength <= queryText.Length Then
                ' If there is a selected text and its bounds are within the full text length,
                ' get the selected text from queryText based on selStart and selLength values
                queryText = queryText.Substring(selStart, selLength)
            End If
            ' Trim the final queryText
            queryText = queryText.Trim()
            ' Separate individual SQL statements using the ";" delimiter
            Dim sqlStatements As String() = queryText.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
            ' This DataAccess lives for the whole loop and is disposed after the last statement or
            ' on the first exception.
            Using g_Data As DataAccess = New DataAccess(logger)

                ' Execute each SQL statement
                For Each sqlStatement As String In sqlStatements
                    ' Trim individual SQL statements as well
                    sqlStatement = sqlStatement.Trim()
                    ' Check if the statement is a select
                    If sqlStatement.ToLower.StartsWith("select") Then
                        ' Only statements whose text begins with 'select', in any case, take this
                        ' branch. A query that begins with WITH, a comment or a parenthesis goes
                        ' to the non-query path, and its rows are not shown.
                        lblTotalRecords.Text = "Fetching data..."
                        sqlResult = g_Data.GetDataTable(sqlStatement, Nothing, 1800)
                        ' If GetDataTable returns Nothing, the grids keep their previous content
                        ' and only the label is reset.
                        If sqlResult IsNot Nothing Then
                            btnSaveResultsToFile.Enabled = sqlResult.Rows.Count > 0

                            dgvQuery.DataSource = Nothing
                            ' dgvQuery and flxResults share this same DataTable instance. The file
                            ' export reads dgvQuery, while the Ctrl+A selection works on
                            ' flxResults.
                            dgvQuery.DataSource = sqlResult
                            dgvQuery.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader
                            dgvQuery.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

                            flxResults.DataSource = Nothing
                            flxResults.DataSource = sqlResult
                            flxResults.AutoSizeRows()
                            flxResults.AutoSizeCols()
                            flxResults.Cols(0).Visible = False

                            lblTotalRecords.Text = $"Total Records: {sqlResult.Rows.Count}"
                        Else
                            ' The Save button keeps whatever state the previous statement left it
                            ' in.
                            lblTotalRecords.Text = "Total Records: 0"
                        End If
                    Else
                        ' RemoveEmptyEntries drops only zero-length pieces. A piece of spaces or
                        ' line breaks, as in '; ;' or after a final ';' followed by a newline, is
                        ' trimmed to nothing and skipped here.
                        If Not String.IsNullOrWhiteSpace(sqlStatement) Then
                            lblTotalRecords.Text = "Executing command..."
                            ' This runs on its own connection, opened and closed for this one
                            ' statement, not on g_Data. A USE, a SET option or a #temp table created
                            ' by one non-SELECT statement does not carry into the next statement
                            ' or into the SELECTs.
                            Dim rowsAffected As Integer = ExecuteSqlAndReturnRowsAffected(sqlStatement, 1800)
                            ' An UPDATE that touches 12 rows shows 'Rows affected: 12.'; a
                            ' statement without a row count shows -1.
                            lblTotalRecords.Text = $"Command executed successfully. Rows affected: {rowsAffected}."
                        End If
                    End If
                Next
            End Using
        Catch ex As Exception
            ' A failed non-query arrives here after ExecuteSqlAndReturnRowsAffected has already
            ' shown its own message; a failed SELECT arrives directly. Statements after the
            ' failing one are not run.
            btnSaveResultsToFile.Enabled = False
            lblTotalRecords.Text = "Total Records: 0"
            MessageBox.Show($"Unable to execute query: {ex.Message}")
        Finally
            ' Regardless of whether there was an exception or not, set the cursor back to the default
            Cursor.Current = Cursors.Default
        End Try

    End Sub
End Class
