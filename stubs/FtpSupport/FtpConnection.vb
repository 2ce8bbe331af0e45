' Stand-in for the outside library Easy.FtpSupport (FtpSupport.dll, shipped beside Start.exe):
' only the members Start/ModMain.vb calls, doing real FTP work through FluentFTP.
' FindFiles reports LastWriteTime 8 hours ahead of local time, as ModMain's AddHours(-8) expects of the
' original library, so that downloaded files get the server's times.
Imports System.IO
Imports FluentFTP

Namespace Easy.FtpSupport

    Public Enum FtpTransferType
        ftAscii = 1
        ftBinary = 2
    End Enum

    Public Structure Win32FindData
        Public FileName As String
        Public FileAttributes As FileAttributes
        Public LastWriteTime As DateTime
    End Structure

    Public Class FtpConnection
        Private m_Client As FtpClient

        ' Connects and logs in; throws when the server can't be reached or refuses the login.
        Public Sub New(ByVal server As String, ByVal user As String, ByVal password As String)
            Me.New(server, 21, user, password)
        End Sub

        Public Sub New(ByVal server As String, ByVal port As Integer, ByVal user As String, ByVal password As String)
            m_Client = New FtpClient(server, If(user, ""), If(password, ""), port)
            m_Client.Config.ConnectTimeout = 10000
            m_Client.Connect()
        End Sub

        Public Sub SetCurrentDirectory(ByVal path As String)
            m_Client.SetWorkingDirectory(path)
        End Sub

        Public Function FileExist(ByVal name As String) As Boolean
            Return m_Client.FileExists(name)
        End Function

        ' access is the WinInet GENERIC_READ flag; only reading is supported.
        Public Function OpenFile(ByVal name As String, ByVal access As Integer, ByVal type As FtpTransferType) As Stream
            Return m_Client.OpenRead(name, DataType(type))
        End Function

        ' Lists the current folder.
        Public Function FindFiles() As Win32FindData()
            Dim items As FtpListItem() = m_Client.GetListing()
            Dim found(items.Length - 1) As Win32FindData
            For i As Integer = 0 To items.Length - 1
                found(i).FileName = items(i).Name
                found(i).FileAttributes = If(items(i).Type = FtpObjectType.Directory, FileAttributes.Directory, FileAttributes.Normal)
                found(i).LastWriteTime = DateTime.SpecifyKind(items(i).Modified, DateTimeKind.Utc).ToLocalTime().AddHours(8)
            Next
            Return found
        End Function

        Public Sub GetFile(ByVal remoteFile As String, ByVal localFile As String, ByVal failIfExists As Boolean, ByVal attributes As FileAttributes, ByVal type As FtpTransferType)
            If failIfExists AndAlso File.Exists(localFile) Then Throw New IOException("文件已存在：" + localFile)
            m_Client.Config.DownloadDataType = DataType(type)
            If m_Client.DownloadFile(localFile, remoteFile, FtpLocalExists.Overwrite) <> FtpStatus.Success Then
                Throw New IOException("下载失败：" + remoteFile)
            End If
            File.SetAttributes(localFile, attributes)
        End Sub

        Public Sub Close()
            m_Client.Dispose()
        End Sub

        Private Shared Function DataType(ByVal type As FtpTransferType) As FtpDataType
            Return If(type = FtpTransferType.ftAscii, FtpDataType.ASCII, FtpDataType.Binary)
        End Function
    End Class

End Namespace
