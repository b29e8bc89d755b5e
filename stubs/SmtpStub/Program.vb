' Stand-in for the mail server that SendTheResult names, which cannot be reached from this
' machine. A small SMTP server on the loopback address, built on the SmtpServer package: it
' accepts any credentials without TLS and writes each message it receives as a .eml file.
' Usage: SmtpStub FOLDER [PORT]   (port 2525 unless told otherwise)
Imports System.Buffers
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Threading.Tasks

Module Program

    Class EmlFolderStore
        Inherits SmtpServer.Storage.MessageStore

        Private ReadOnly Folder As String

        Sub New(ByVal folder As String)
            Me.Folder = folder
        End Sub

        Public Overrides Async Function SaveAsync(ByVal context As SmtpServer.ISessionContext, ByVal transaction As SmtpServer.IMessageTransaction, ByVal buffer As ReadOnlySequence(Of Byte), ByVal cancellationToken As CancellationToken) As Task(Of SmtpServer.Protocol.SmtpResponse)
            Dim name As String = DateTime.UtcNow.ToString("yyyyMMddHHmmssfff") & "-" & Guid.NewGuid().ToString("N") & ".eml"
            Await File.WriteAllBytesAsync(Path.Combine(Folder, name), buffer.ToArray(), cancellationToken)
            Return SmtpServer.Protocol.SmtpResponse.Ok
        End Function
    End Class

    Function Main(ByVal args As String()) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: SmtpStub FOLDER [PORT]")
            Return 2
        End If
        Dim folder As String = Path.GetFullPath(args(0))
        Directory.CreateDirectory(folder)
        Dim port As Integer = If(args.Length > 1, Integer.Parse(args(1)), 2525)
        Dim options = New SmtpServer.SmtpServerOptionsBuilder() _
            .ServerName("localhost") _
            .Endpoint(Sub(b) b.Endpoint(New IPEndPoint(IPAddress.Loopback, port)).AllowUnsecureAuthentication(True)) _
            .Build()
        Dim services As New SmtpServer.ComponentModel.ServiceProvider()
        services.Add(New EmlFolderStore(folder))
        services.Add(New SmtpServer.Authentication.DelegatingUserAuthenticator(Function(user As String, password As String) True))
        Dim server As New SmtpServer.SmtpServer(options, services)
        Console.WriteLine("SMTP stand-in on 127.0.0.1:" & port & ", writing to " & folder)
        server.StartAsync(CancellationToken.None).GetAwaiter().GetResult()
        Return 0
    End Function
End Module
