Imports System.IO
Imports System.Xml.Linq
Imports CYBELIO.Trends.Utils
Imports Serilog

Namespace CYBELIO.Trends.Data
    ''' <summary>
    ''' Program settings. The XML settings live in Trends.settings.xml in the program's folder and
    ''' work before any database is known; the DB settings live in Trends_Settings, one row per
    ''' computer, app, section and key.
    ''' </summary>
    Public Module modSettings

        ''' <summary>
        ''' GetDocsFolder maps these to folders under Documents\Trends: PDF to Reports, Text to
        ''' Interfaces, and both CSV and TAB to Exports.
        ''' </summary>
        Public Enum ExportFileType
            Text
            CSV
            TAB
            PDF
        End Enum

        ''' <summary>What GetDocsFolder does with the folder: leave it, or create it when missing.</summary>
        Public Enum ValidationOptions
            ''' <summary>
            ''' GetDocsFolder only compares against None, so each of the other three members creates
            ''' the folder in the same way.
            ''' </summary>
            None
            CreateIfNotExist
            CreateIfMissing
            EnsureDirectoryExists
        End Enum

        ''' <summary>What GetDocsFolder does when the folder cannot be had: fall back to the documents folder, or throw.</summary>
        Public Enum InvalidPathOptions
            ''' <summary>
            ''' With None a folder that cannot be created is logged and the Documents folder itself
            ''' is used; with Throw the original exception reaches the caller.
            ''' </summary>
            None
            [Throw]
        End Enum

        ''' <summary>
        ''' GetDocsFolder returns its path in this form.
        ''' </summary>
        Public Class DocsFolder
            ''' <summary>The folder, ending with a path separator.</summary>
            Public Property DocPath As String
        End Class

        ''' <summary>
        ''' When left Nothing, each database setting call creates its own DataAccess and disposes it
        ''' afterwards; one set here is shared and never disposed by this module.
        ''' </summary>
        Public Property DataAccess As IDataAccess
        ''' <summary>
        ''' When left Nothing, logging goes to Serilog's global logger. That logger is read on each
        ''' use, so a later replacement of it is picked up.
        ''' </summary>
        Public Property Logger As ILogger

        ''' <summary>
        ''' Serialises every read and write of the settings file within this process, so a read
        ''' never sees a save in progress.
        ''' </summary>
        Private ReadOnly xmlLock As New Object

        ''' <summary>
        ''' Qualified as Serilog.Log.Logger below because this property, named Log, hides the
        ''' Serilog class inside the module.
        ''' </summary>
        Private ReadOnly Property Log As ILogger
            Get
                Return If(Logger, Serilog.Log.Logger)
            End Get
        End Property

        ''' <summary>
        ''' BaseDirectory is the program's folder, so the file does not depend on the current
        ''' working directory.
        ''' </summary>
        Public ReadOnly Property SettingsFile As String
            Get
                Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Trends.settings.xml")
            End Get
        End Property

        ''' <summary>
        ''' Walks Root, then App, Section and Key elements, each matched on its name attribute
        ''' ignoring case, with the first match winning. For ("Trends", "Settings", "ServerName")
        ''' the value sits in Settings/App[name=Trends]/Section[name=Settings]/Key[name=ServerName].
        ''' With create False it returns Nothing at the first missing level; with create True it
        ''' adds the missing elements.
        ''' </summary>
        Private Function FindKey(doc As XDocument, app As String, section As String, key As String, create As Boolean) As XElement
            Dim parent As XElement = doc.Root
            For Each part In {("App", app), ("Section", section), ("Key", key)}
                Dim child = parent.Elements(part.Item1).FirstOrDefault(Function(e) String.Equals(CStr(e.Attribute("name")), part.Item2, StringComparison.OrdinalIgnoreCase))
                If child Is Nothing Then
                    If Not create Then Return Nothing
                    child = New XElement(part.Item1, New XAttribute("name", part.Item2))
                    parent.Add(child)
                End If
                parent = child
            Next
            Return parent
        End Function

        ''' <summary>
        ''' A missing file, a missing key, or any load or parse error yields defaultValue, and
        ''' errors are logged rather than thrown. A key that exists but is empty returns "", not the
        ''' default.
        ''' </summary>
        Public Function GetSettingXml(app As String, section As String, key As String, Optional defaultValue As String = "") As String
            SyncLock xmlLock
                Try
                    If Not File.Exists(SettingsFile) Then Return defaultValue
                    Dim node = FindKey(XDocument.Load(SettingsFile), app, section, key, False)
                    Return If(node Is Nothing, defaultValue, node.Value)
                Catch ex As Exception
                    Log.Here().Error(ex, "Reading setting {Key} from {File}", key, SettingsFile)
                    Return defaultValue
                End Try
            End SyncLock
        End Function

        Public Sub SaveSettingXml(app As String, section As String, key As String, value As String)
            SyncLock xmlLock
                ' A missing file starts a new document rooted at Settings. Load and save errors
                ' are not caught here, so they reach the caller, and each save rewrites the whole
                ' file.
                Dim doc = If(File.Exists(SettingsFile), XDocument.Load(SettingsFile), New XDocument(New XElement("Settings")))
                FindKey(doc, app, section, key, True).Value = If(value, "")
                doc.Save(SettingsFile)
            End SyncLock
        End Sub

        ''' <summary>
        ''' owned is True only when a new DataAccess was made here, which tells the caller it must
        ''' dispose it.
        ''' </summary>
        Private Function SettingsAccess(ByRef owned As Boolean) As IDataAccess
            owned = DataAccess Is Nothing
            Return If(DataAccess, New DataAccess(Log))
        End Function

        ''' <summary>No database is known before the first-run prompt has saved a server name.</summary>
        Private Function NoServer() As Boolean
            ' The "None" default also covers a missing file or key, so GetSettingDB then returns
            ' its default and SaveSettingDB does nothing.
            Return GetSettingXml("Trends", "Settings", "ServerName", "None") = "None"
        End Function

        Public Function GetSettingDB(app As String, section As String, key As String, Optional defaultValue As String = "") As String
            If NoServer() Then Return defaultValue
            Dim owned As Boolean
            Dim da = SettingsAccess(owned)
            Try
                ' Rows are keyed by this computer's name, so each workstation keeps its own
                ' values; only the first row returned is read.
                Dim dt = da.GetDataTable("SELECT Set_Value FROM Trends_Settings WHERE Set_ComputerName = @Computer AND Set_AppName = @App AND Set_Section = @Section AND Set_Key = @Key",
                                         {"@Computer", Environment.MachineName, "@App", app, "@Section", section, "@Key", key}, 30)
                ' A missing table, no row, or a NULL value all give defaultValue. Database errors
                ' are not caught here.
                If dt Is Nothing OrElse dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return defaultValue
                Return CStr(dt.Rows(0)(0))
            Finally
                If owned Then da.Dispose()
            End Try
        End Function

        Public Sub SaveSettingDB(app As String, section As String, key As String, value As String)
            If NoServer() Then Exit Sub
            Dim owned As Boolean
            Dim da = SettingsAccess(owned)
            Dim args As Object() = {"@Computer", Environment.MachineName, "@App", app, "@Section", section, "@Key", key, "@Value", If(value, "")}
            Try
                ' An update followed by an insert when no row changed. The first save of a key
                ' updates 0 rows and inserts; later saves update that row.
                If da.ExecuteCommand("UPDATE Trends_Settings SET Set_Value = @Value WHERE Set_ComputerName = @Computer AND Set_AppName = @App AND Set_Section = @Section AND Set_Key = @Key", args, 30) = 0 Then
                    da.ExecuteCommand("INSERT INTO Trends_Settings (Set_ComputerName, Set_AppName, Set_Section, Set_Key, Set_Value) VALUES (@Computer, @App, @Section, @Key, @Value)", args, 30)
                End If
            Catch ex As Exception
                ' Failures are logged and swallowed, so callers cannot tell whether the save took
                ' effect.
                Log.Here().Error(ex, "Saving setting {App}/{Section}/{Key}", app, section, key)
            Finally
                If owned Then da.Dispose()
            End Try
        End Sub

        ''' <summary>True on a hosted (cloud) install, which has no access to the server's folders: XML setting IsOnCloud.</summary>
        Public Function IsOnCloud() As Boolean
            Dim value = GetSettingXml("Trends", "Settings", "IsOnCloud", "False")
            ' Only "1" or "true" in any case counts; any other text, such as "yes", gives False.
            Return value = "1" OrElse String.Equals(value, "True", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' The folder for a kind of file under the user's documents\Trends: Exports (CSV, TAB),
        ''' Reports (PDF) or Interfaces (Text), plus subFolder when given.
        ''' </summary>
        Public Function GetDocsFolder(fileType As ExportFileType, validation As ValidationOptions, invalidPath As InvalidPathOptions, subFolder As String) As DocsFolder
            Dim docs = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim kind = If(fileType = ExportFileType.PDF, "Reports", If(fileType = ExportFileType.Text, "Interfaces", "Exports"))
            Dim folder = Path.Combine(docs, "Trends", kind)
            ' subFolder is appended as given, so it may hold several levels.
            If Not String.IsNullOrEmpty(subFolder) Then folder = Path.Combine(folder, subFolder)
            Try
                ' CreateDirectory also succeeds when the folder already exists. With None nothing
                ' is checked, and the path is returned whether or not it exists.
                If validation <> ValidationOptions.None Then Directory.CreateDirectory(folder)
            Catch ex As Exception
                If invalidPath = InvalidPathOptions.Throw Then Throw
                Log.Here().Error(ex, "Docs folder {Folder} cannot be created", folder)
                ' The fallback is Documents itself, not Documents\Trends.
                folder = docs
            End Try
            ' The separator is trimmed and then re-added, so DocPath always ends with exactly one,
            ' e.g. ...\Documents\Trends\Exports\ ready for a file name.
            Return New DocsFolder With {.DocPath = folder.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar}
        End Function
    End Module
End Namespace
