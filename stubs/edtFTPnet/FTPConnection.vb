' Stand-in for the EnterpriseDT.Net.Ftp library (edtFTPnet), which no package registry serves.
' It holds only what Update Center calls, and does the work through System.Net.FtpWebRequest.
Imports System.IO
Imports System.Net

Namespace Global.EnterpriseDT.Net.Ftp
    Public Enum FTPTransferType
        ASCII
        BINARY
    End Enum

    Public Enum FTPConnectMode
        ACTIVE
        PASV
    End Enum

    Public Class FTPFileTransferEventArgs
        Inherits EventArgs

        Public ReadOnly FileSize As Long

        Public Sub New(ByVal fileSize As Long)
            Me.FileSize = fileSize
        End Sub
    End Class

    Public Class BytesTransferredEventArgs
        Inherits EventArgs

        Public ReadOnly ByteCount As Long

        Public Sub New(ByVal byteCount As Long)
            Me.ByteCount = byteCount
        End Sub
    End Class

    Public Class FTPConnection
        Public ServerAddress As String = ""
        Public ServerPort As Integer = 21
        Public UserName As String = ""
        Public Password As String = ""
        Public TransferType As FTPTransferType = FTPTransferType.BINARY
        Public ConnectMode As FTPConnectMode = FTPConnectMode.PASV

        Private _isConnected As Boolean = False
        Private _isTransferring As Boolean = False
        Private _cancel As Boolean = False

        Public Event Downloading As EventHandler(Of FTPFileTransferEventArgs)
        Public Event Downloaded As EventHandler(Of FTPFileTransferEventArgs)
        Public Event BytesTransferred As EventHandler(Of BytesTransferredEventArgs)

        Public ReadOnly Property IsConnected() As Boolean
            Get
                Return _isConnected
            End Get
        End Property

        Public ReadOnly Property IsTransferring() As Boolean
            Get
                Return _isTransferring
            End Get
        End Property

        ' Logs in and asks for the working folder; throws when the server can't be reached or refuses.
        Public Sub Connect()
            Dim response As WebResponse = CreateRequest("/", WebRequestMethods.Ftp.PrintWorkingDirectory).GetResponse()
            response.Close()
            _isConnected = True
        End Sub

        Public Sub DownloadFile(ByVal localPath As String, ByVal remotePath As String)
            Dim request As FtpWebRequest = CreateRequest(remotePath, WebRequestMethods.Ftp.DownloadFile)
            Dim response As WebResponse = request.GetResponse()
            ' The size is known only where the server's reply names it.
            RaiseEvent Downloading(Me, New FTPFileTransferEventArgs(Math.Max(response.ContentLength, 0)))
            Dim stream As Stream = response.GetResponseStream()
            Dim fs As New FileStream(localPath, FileMode.Create)
            Dim buffer(4095) As Byte
            Dim len As Integer
            Dim count As Long = 0
            _cancel = False
            _isTransferring = True
            Try
                Do
                    len = stream.Read(buffer, 0, buffer.Length)
                    If len = 0 Then Exit Do
                    fs.Write(buffer, 0, len)
                    count += len
                    RaiseEvent BytesTransferred(Me, New BytesTransferredEventArgs(count))
                Loop Until _cancel
            Finally
                _isTransferring = False
                fs.Close()
                If _cancel Then request.Abort() Else response.Close()
            End Try
            RaiseEvent Downloaded(Me, New FTPFileTransferEventArgs(count))
        End Sub

        Public Sub CancelTransfer()
            _cancel = True
        End Sub

        ''' <summary>
        ''' Only clears the connected flag and ignores abruptly, whereas edtFTPnet's Close ends its
        ''' open control connection and sends QUIT unless abruptly is true.
        ''' </summary>
        Public Sub Close(ByVal abruptly As Boolean)
            _isConnected = False
        End Sub

        Private Function CreateRequest(ByVal remotePath As String, ByVal method As String) As FtpWebRequest
            Dim request As FtpWebRequest = WebRequest.Create("ftp://" & ServerAddress & ":" & ServerPort & "/" & remotePath.TrimStart("/"c))
            request.Method = method
            request.UseBinary = (TransferType = FTPTransferType.BINARY)
            request.UsePassive = (ConnectMode = FTPConnectMode.PASV)
            ' Each request opens and drops its own connection, so no login persists between calls,
            ' unlike edtFTPnet, whose Connect holds one control session until Close.
            request.KeepAlive = False
            request.Proxy = Nothing
            If UserName.Length > 0 Then request.Credentials = New NetworkCredential(UserName, Password)
            Return request
        End Function
    End Class
End Namespace
