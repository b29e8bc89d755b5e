Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

' The mail button, against the SMTP stand-in in stubs/ (built before the tests run).
Public Class MailTests
    Inherits FormTest

    ''' <summary>
    ''' The mail test requires the mail body to end with this text, once trailing blanks are
    ''' trimmed.
    ''' </summary>
    Const Note As String = "A note typed by the tester."

    Private Shared Function FreePort() As Integer
        ' Port 0 makes the system choose a free port; stopping the listener releases it for the
        ' next user, or leaves nothing listening there at all.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    ' Runs Verify over 1 to 15, types the note, points the program at the port and clicks the mail button.
    Private Function SendTo(ByVal port As Integer) As String
        Environment.SetEnvironmentVariable("SMTP_SERVER", "127.0.0.1")
        ' The program is pointed at the mail server only through these two variables, which are
        ' set before the mail button is clicked.
        Environment.SetEnvironmentVariable("SMTP_PORT", port.ToString())
        Box("OddNumber") = "1"
        Box("power") = "3"
        Click("Running")
        Box("BranchList") = Box("BranchList") & Note
        ' The report is taken before mailing, so the text the send appends can be told apart; the
        ' mail body must start with this report.
        Dim report As String = Box("RichText2")
        Click("SendMailBut")
        Return report
    End Function

    <Fact>
    Sub MailButtonSendsTheReportAndTheNote()
        ' The path is handed to the mail server process, and exactly one message file is expected
        ' there.
        Dim folder As String = Path.Combine(Desktop, "mail")
        Dim port As Integer = FreePort()
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(root, "stubs"))
            ' The trailing slash is trimmed so that GetDirectoryName moves up one folder instead
            ' of only removing the slash.
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        End While
        Dim stub As Process = Process.Start(New ProcessStartInfo("dotnet", String.Format("""{0}"" ""{1}"" {2}", Path.Combine(root, "stubs", "SmtpStub", "bin", "Debug", "net10.0", "SmtpStub.dll"), folder, port)) With {.UseShellExecute = False})
        Dim report As String
        Try
            ' Until a connection succeeds the server is not yet listening, and a send made earlier
            ' would fail.
            Assert.True(WaitFor(Function()
                                    Try
                                        Using client As New TcpClient("127.0.0.1", port)
                                        End Using
                                        Return True
                                    Catch ex As SocketException
                                        Return False
                                    End Try
                                End Function))
            report = SendTo(port)
            ' Sending is treated as done once the button is disabled and the log has grown past
            ' the saved report.
            Assert.True(WaitFor(Function() Not Ctl(Of Button)("SendMailBut").Enabled And Box("RichText2").Length > report.Length))
        Finally
            ' The process is killed even when an assertion fails, so it does not outlive the test.
            stub.Kill()
        End Try
        ' Carriage returns are dropped so the comparison only needs line feeds.
        Assert.EndsWith("Your feedback was sent to us safely. " & vbLf & "Thank you for your greate contribution. " & vbLf, Box("RichText2").Replace(vbCr, ""))
        Assert.StartsWith("The test result was sent successfully!", Messages.Single())
        Dim mail As MimeKit.MimeMessage = MimeKit.MimeMessage.Load(Directory.GetFiles(folder).Single())
        Assert.Equal("results@collatz-research.example", mail.To.Mailboxes.Single().Address)
        Assert.Equal("The result of the Verification Test for Collatz Tree Structure", mail.Subject)
        Dim body As String = mail.TextBody.Replace(vbCr, "")
        Assert.StartsWith(report.Replace(vbCr, ""), body)
        Assert.EndsWith(vbLf & Note, body.TrimEnd())
    End Sub

    <Fact>
    Sub MailButtonReportsAFailureAndStaysEnabled()
        ' A fresh free port has no listener on it, so the send is refused.
        SendTo(FreePort())
        Assert.True(WaitFor(Function() Box("RichText2").Contains("ERROR: Failed to send the result.")))
        Assert.EndsWith("ERROR: Failed to send the result.", Box("RichText2").TrimEnd())
        Assert.StartsWith("ERROR: ", Messages.Single())
        ' After a failure the button stays enabled, unlike after a success, where the wait
        ' requires it to be disabled.
        Assert.True(Ctl(Of Button)("SendMailBut").Enabled)
    End Sub
End Class
