' Writes one CSV row per value to a caller-supplied StreamWriter: the value's bit length, the
' values passed with it, and its binary form reversed. Each row also updates running totals and
' maxima kept in the class. For odd values, the row also records how many times 2 divides the bit
' length, and the name is shortened and marked. A separate routine mails a short text result over
' SMTP.
Imports System.Numerics
Imports System.IO
Imports MailKit.Net.Smtp
Imports MimeKit

Public Class Form1

    Public CollatzStreaming As Boolean
    Public TrancatedStreaming As Boolean
    Public ChainStreaming As Boolean
    Public NumberStreaming As Boolean
    Public GoonFlag As Boolean
    ''' <summary>
    ''' ExportZelkovaCsv checks this at entry and in every pass of its doubling loop, and returns 0
    ''' once it is set.
    ''' </summary>
    Public StopFlag As Boolean
    Public Working As Boolean

    Public Function ExportZelkovaCsv(SW As StreamWriter, namae As String, oya As BigInteger, kodomo As BigInteger, hubo As BigInteger, zokugara As BigInteger) As Integer
        Dim cn As BigInteger
        Dim gh As Integer
        Dim a As String
        Dim b As String

        multiz3count += 1

        If StopFlag = True Then
            Return 0
        End If

        gh = 0

        ' Bit length, e.g. 13 (binary 1101) gives 4; the row stores the bit string reversed, least
        ' significant bit first.
        cn = zokugara.GetBitLength()
        b = String.Format("""{0}"",{1},{2},{3},{4},""{5}"",{6}", Mid(namae, 1, namae.Length - 1), cn, oya, kodomo, hubo, StrReverse(String.Format("{0:B}", zokugara)), gh)
        If cn > MaxLoopis Then MaxLoopis = cn
        If gh > Highest7 Then Highest7 = gh
        TotalLoops += cn

        ' Only when zokugara is odd; gh is then the power of 2 in its bit length cn, 0 when cn is odd.
        If (zokugara And 1) <> 0 Then
            Dim w7 = 1
            ' For cn = 12, 12 Mod 2 and 12 Mod 4 are 0 but 12 Mod 8 is 4, so w7 stops at 3 and gh
            ' becomes 2; an odd zokugara makes cn at least 1, so the loop ends.
            Do Until cn Mod (2 ^ w7) <> 0
                w7 += 1
            Loop
            gh = w7 - 1
            If gh > 1 Then
                b = String.Format("""{0}"",{1},{2},{3},{4},""{5}"",{6}", Mid(namae, 1, namae.Length - 2), cn, oya, kodomo, hubo, StrReverse(String.Format("{0:B}", zokugara)), gh)
                ' With gh = 2 the name loses 2^2 - 3 = 1 character before the suffix; a larger gh
                ' trims more.
                namae = Mid(namae, 1, namae.Length + 3 - (2 ^ gh)) + "(Even)"
                TrancatedCount += 1
            End If

            If cn >= MaxCollatzLoop Then
                MaxCollatzLoop = cn
                MaxCollatzItem = b
            End If

        End If

        a = namae + "," + b
        SW.WriteLine(a)
GoCheck:
        ' Each pass doubles zokugara; the function returns only when StopFlag is set or the
        ' doubled value equals oya.
        zokugara <<= 1

        If StopFlag = True Then Return 0

        If oya = zokugara Then Return 0


        If zokugara = 1 Then
            GoTo OKlabel
        ElseIf zokugara Mod 3 <> 0 OrElse (zokugara / 3) Mod 2 = 0 Then
OKlabel:
            gh = gh + 1
            If gh > Highest7 Then Highest7 = gh
        End If

        GoTo GoCheck

    End Function

    Public Sub UpdateTreeHeight(N As BigInteger)


    End Sub

    ''' <summary>
    ''' Callers cannot await this Async Sub; failures surface only in a message box. The body is
    ''' CollatzDepth, then a file name on its own line.
    ''' </summary>
    Async Sub SendTheResult()
        Dim ms As MailKit.Net.Smtp.SmtpClient = New MailKit.Net.Smtp.SmtpClient()
        Dim MyAddress As String = "NoReply <noreply@mail.example>"
        Dim yourAddress As String = "recipient@mail.example"

        'メールの内容を設定する
        Dim setd As String
        setd = CollatzDepth & vbCrLf & "collatzheight2.csv"
        Dim message As New MimeMessage()
        message.From.Add(MailboxAddress.Parse(MyAddress))
        message.To.Add(MailboxAddress.Parse(yourAddress))
        message.Subject = "result"
        message.Body = New TextPart("plain") With {.Text = setd}

        '送信する
        Try
            ' Port 587, upgrading to TLS only if the server offers it; the client is disposed
            ' after the Try whether or not sending failed.
            Await ms.ConnectAsync("smtp-mail.outlook.com", 587, MailKit.Security.SecureSocketOptions.StartTlsWhenAvailable)
            Await ms.AuthenticateAsync("<smtp-user>", "<smtp-password>")
            Await ms.SendAsync(message)
        Catch ex As Exception
            MsgBox("ERROR: " & ex.ToString)
        End Try
        ms.Dispose()

    End Sub

End Class
