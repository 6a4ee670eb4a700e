Imports CYBELIO.Trends.Data
Imports Renci.SshNet

Namespace CYBELIO.Utils.SFTP

    ''' <summary>
    ''' Single-file SFTP transfers. Host, port, the account of each login and the remote folder of
    ''' each directory come from the XML settings, section Trends/SFTP: Host, Port, {LoginAs}User,
    ''' {LoginAs}Password and {FTPDirectory}Dir (e.g. DataTierUser, UpdateClientDir).
    ''' </summary>
    Public Class SFTPClass

        ''' <summary>The account to sign in with.</summary>
        Public Enum LoginAs
            DataTier
            BatchWarrants
        End Enum

        ''' <summary>The remote folder to work in.</summary>
        Public Enum FTPDirectory
            UpdateClient
            Test
        End Enum

        Private ReadOnly host As String
        Private ReadOnly port As Integer
        Private ReadOnly user As String
        Private ReadOnly password As String
        Private ReadOnly remoteDir As String
        Private ReadOnly sysIdNum As Integer
        Private ReadOnly logProgress As Boolean

        ''' <param name="sysIdNum">The system number the transfers are logged under.</param>
        ''' <param name="installGuid">The installation's id, logged with the system number.</param>
        ''' <param name="logProgress">Also log each transfer's byte count as it goes.</param>
        Public Sub New(login As LoginAs, directory As FTPDirectory, sysIdNum As Integer, installGuid As String, logProgress As Boolean)
            host = GetSettingXml("Trends", "SFTP", "Host", "")
            port = CInt(Val(GetSettingXml("Trends", "SFTP", "Port", "22")))
            user = GetSettingXml("Trends", "SFTP", login.ToString() & "User", "")
            password = GetSettingXml("Trends", "SFTP", login.ToString() & "Password", "")
            remoteDir = GetSettingXml("Trends", "SFTP", directory.ToString() & "Dir", directory.ToString())
            Me.sysIdNum = sysIdNum
            Me.logProgress = logProgress
            Logger.Information("SFTP {User}@{Host}:{Port} {Dir} for system {SysId} ({Guid})", user, host, port, remoteDir, sysIdNum, installGuid)
        End Sub

        Private ReadOnly Property Logger As Serilog.ILogger
            Get
                Return TrendsGlobals.GlobalVars.Logger
            End Get
        End Property

        Private Function RemotePath(fileName As String) As String
            Return If(remoteDir = "", fileName, remoteDir.TrimEnd("/"c) & "/" & fileName)
        End Function

        Private Function Connect() As SftpClient
            If host = "" Then Throw New InvalidOperationException("No SFTP host is set (XML setting Trends/SFTP/Host).")
            Dim client As New SftpClient(host, port, user, password)
            client.Connect()
            Return client
        End Function

        Private Function Progress(name As String) As Action(Of ULong)
            If Not logProgress Then Return Nothing
            Return Sub(bytes) Logger.Debug("SFTP {File}: {Bytes} bytes", name, bytes)
        End Function

        ''' <summary>Downloads remoteFileName from the remote folder to localPath, replacing it.</summary>
        Public Sub downloadFileSingle(remoteFileName As String, localPath As String)
            ' The local file is made only once connected, and removed if the download fails, so a
            ' failed download never leaves a partial file behind.
            Using client = Connect()
                Try
                    Using output = IO.File.Create(localPath)
                        client.DownloadFile(RemotePath(remoteFileName), output, Progress(remoteFileName))
                    End Using
                Catch
                    IO.File.Delete(localPath)
                    Throw
                End Try
            End Using
            Logger.Information("SFTP downloaded {Remote} to {Local} for system {SysId}", RemotePath(remoteFileName), localPath, sysIdNum)
        End Sub

        ''' <summary>Uploads localPath into the remote folder as remoteFileName, replacing it.</summary>
        Public Sub uploadFileSingle(localPath As String, remoteFileName As String)
            Using client = Connect(), input = IO.File.OpenRead(localPath)
                client.UploadFile(input, RemotePath(remoteFileName), True, Progress(remoteFileName))
            End Using
            Logger.Information("SFTP uploaded {Local} to {Remote} for system {SysId}", localPath, RemotePath(remoteFileName), sysIdNum)
        End Sub
    End Class
End Namespace
