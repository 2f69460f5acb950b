Option Explicit On 

Imports System.Net
Imports System
Imports System.IO
Imports System.Text
Imports System.Web.Mail

''' <summary>
''' Sends one plain-text message to MailTo from MailFrom with Subject, either through
''' System.Web.Mail or by writing raw SMTP to a socket. Afterwards ErrMsg is empty on success or
''' holds the failure text.
''' </summary>
Public Class Aj_1113
    ' Email Test Case Class

    ' Class variables
    Public MailTo As String
    Public MailFrom As String
    Public Subject As String
    Public ErrMsg As String

    ' Send an email message
    ' Returns True if successful. Returns false if error occurred
    Public Function Aj_1118(ByVal Msg As String) As Boolean
        ' The System.Web.Mail route is taken only when g.emUseCDO is set and the OS reports
        ' Win32NT. Every other combination uses the hand-built socket conversation in Aj_1124.
        If g.emUseCDO And g.osPlatform = PlatformID.Win32NT Then
            Return Aj_1119(Msg)
        Else
            Dim vmsg As Boolean = Aj_1124(Msg)
            Return vmsg
        End If
    End Function

    ' This code will work on W2K because it uses Collaboration data objects
    Public Function Aj_1119(ByVal Msg As String) As Boolean
        Dim MailMsg As New MailMessage

        Try
            MailMsg.From = MailFrom
            MailMsg.To = MailTo
            MailMsg.Subject = Subject
            MailMsg.Body = Msg

            ' plain text message
            MailMsg.BodyFormat = MailFormat.Text
            ' Every message goes out as high priority. SmtpMail.SmtpServer, set next, is a shared
            ' setting, so it applies to every SmtpMail send in the process.
            MailMsg.Priority = MailPriority.High

            ' specify smtp server
            SmtpMail.SmtpServer = g.emServer

            ' send mail
            SmtpMail.Send(MailMsg)

            ' empty error message indicates no error
            ErrMsg = "" ' No Error

            Return True
        Catch ex As Exception
            ErrMsg = ex.Message
            ' Any failure from SmtpMail.Send, such as an unreachable server or a rejected address,
            ' ends here with False, and the text goes both to ErrMsg and to WriteLog.
            Call WriteLog("Email could not be sent to " & MailTo & ": " & ex.Message, "CTestCaseEmail.Mail")
            Return False
        End Try
    End Function

    ' Build the email message manually (needed in NT4 because cdo.mailer.1 does not exist)
    Public Function Aj_1124(ByVal Msg As String) As Boolean

        ' Some SMTP servers are very picky about the end of line characters they send with the HELO
        ' Without the 2nd line terminator some servers (like MessageSave) fail
        Dim szCommand As String
        ' The whole SMTP conversation is built as one string and written in a single send, so the
        ' server's replies are not checked command by command, only the last one read.
        If g.emUseLogon Then
            ' With logon enabled the order is EHLO, which lets the server offer AUTH, then AUTH
            ' LOGIN, then the trimmed account and password, each Base64-encoded by Base64Encode and
            ' on a line of its own.
            szCommand = "EHLO " & vbCrLf & "AUTH LOGIN" & vbCrLf & Base64Encode(g.emAccount.Trim()) & vbCrLf & Base64Encode(g.emPassword.Trim()) & vbCrLf
        Else
            szCommand = "HELO " & vbCrLf
        End If
        ' For MailFrom a@x and MailTo b@y without logon, the text is "HELO ", "MAIL FROM:<a@x>",
        ' "RCPT TO:<b@y>" and "DATA", each ending in CRLF. The headers, a blank line and Msg
        ' follow, then a line holding only a dot, which ends the message data.
        Dim szMsg As String = szCommand & _
          "MAIL FROM:<" & MailFrom & ">" & vbCrLf & _
          "RCPT TO:<" & MailTo & ">" & vbCrLf & _
          "DATA" & vbCrLf & _
          "Date: " & Format(Now, "ddd, d MMM yyyy HH:mm:ss") & vbCrLf & _
          "From: " & MailFrom & vbCrLf & _
          "To: " & MailTo & vbCrLf & _
          "Subject: " & Subject & vbCrLf & _
          "Content-Type: text/plain; charset=us-ascii" & vbCrLf & vbCrLf & Msg & vbCrLf & "." & vbCrLf

        Dim Buffer() As Byte
        Dim ReceivedData As String
        Dim ReadBytes As Integer
        Dim NByteMsg As Integer
        Dim sServerTime As IPEndPoint
        Dim hServerEntry As IPHostEntry
        Dim s As System.Net.Sockets.Socket
        ' Filled from g.emTimeOut, which is in seconds, so 30 becomes 30000 ms. The value is used
        ' for both sends and receives.
        Dim iMilliSecTimeOut As Integer

        ReDim Buffer(1536)

        ' Convert the timeout from seconds to milliseconds
        iMilliSecTimeOut = g.emTimeOut * 1000

        If g.emServer.Trim() = "" Then
            ErrMsg = "Server name not provided. Email not sent."
            Call WriteLog("Email could not be sent to " & MailTo & " because SMTP server was not specified", "CTestCaseEmail.Mail")
            Return False
        End If

        Try

            hServerEntry = Dns.Resolve(g.emServer)
            sServerTime = New IPEndPoint(hServerEntry.AddressList(0), g.emPort)

            s = New System.Net.Sockets.Socket(Sockets.AddressFamily.InterNetwork, Sockets.SocketType.Stream, Sockets.ProtocolType.Tcp)
            s.SetSocketOption(Sockets.SocketOptionLevel.Socket, Sockets.SocketOptionName.ReceiveTimeout, iMilliSecTimeOut)
            s.SetSocketOption(Sockets.SocketOptionLevel.Socket, Sockets.SocketOptionName.SendTimeout, iMilliSecTimeOut)

            ' start connection
            s.Connect(sServerTime)

            ' If the server closes at once and zero bytes arrive, the 220 check is skipped and the
            ' script is still sent.
            ReadBytes = s.Receive(Buffer, UBound(Buffer), Sockets.SocketFlags.None)

            If ReadBytes > 0 Then
                ReceivedData = Left(System.Text.Encoding.ASCII.GetChars(Buffer), ReadBytes)
                ' The server must greet us with a 220 response
                If Not (Left(ReceivedData, 3) = "220") Then
                    ' A greeting that does not start with 220 raises an error, which the outer
                    ' Catch turns into a False result.
                    Err.Raise(vbObjectError + 2, , "Server Response: " & ReceivedData)
                End If
            End If

            ' send connection message
            NByteMsg = System.Text.Encoding.ASCII.GetByteCount(szMsg)
            ' ASCII encoding turns any non-ASCII character in the addresses, subject or body into
            ' "?". Buffer is replaced by an array exactly the script's length, so the later
            ' Receive calls take at most that length minus one.
            Buffer = System.Text.Encoding.ASCII.GetBytes(szMsg)
            s.Send(Buffer, NByteMsg, Sockets.SocketFlags.None)

            ReadBytes = s.Receive(Buffer, UBound(Buffer), Sockets.SocketFlags.None)

            If ReadBytes > 0 Then
                ' Check the reply to the last command
                Dim arrMsgs As Object = Split(Left(System.Text.Encoding.ASCII.GetChars(Buffer), ReadBytes), vbCrLf)


                ' Splitting on CRLF leaves an empty element after the final terminator, so UBound
                ' - 1 is the last complete line. For example, "250 OK" CRLF "354 Go" CRLF splits
                ' into three elements, and element 1, "354 Go", is the one tested.
                If UBound(arrMsgs) > 0 Then
                    If Left(CType(arrMsgs(UBound(arrMsgs) - 1), String), 3) = "250" Then
                        ReadBytes = 0
                    ElseIf CStr(arrMsgs(UBound(arrMsgs) - 1)) Like "[45]##*" Then
                        ' A refusal (4xx or 5xx) as the last reply read means the mail was not sent.
                        Err.Raise(vbObjectError + 3, , "Server Response: " & CStr(arrMsgs(UBound(arrMsgs) - 1)))
                    End If
                End If
            End If

            ' close the socket w/o waiting for an ack.
            NByteMsg = System.Text.Encoding.ASCII.GetByteCount("QUIT" & vbCrLf)
            Buffer = System.Text.Encoding.ASCII.GetBytes("QUIT" & vbCrLf)
            s.Send(Buffer, NByteMsg, Sockets.SocketFlags.None)

            ' The reply to QUIT gets only 2000 ms, and any timeout or error from that read is
            ' swallowed so that shutdown and close still happen.
            Try
                'Set recv timeout very low so if we get no ack quickly we shutdown the connection and terminate
                s.SetSocketOption(Sockets.SocketOptionLevel.Socket, Sockets.SocketOptionName.ReceiveTimeout, 2000)
                ReadBytes = s.Receive(Buffer, UBound(Buffer), Sockets.SocketFlags.None)
            Catch ex1 As Exception
            End Try

            ' shutdown of socket
            s.Shutdown(Sockets.SocketShutdown.Both)
            s.Close()

            ' at this point we were able to lookup the server do a handshake (sort of)
            ' send the message but there is no test to check that the message
            ' reached the final destination.
            ErrMsg = "" ' No Error
            Return True
        Catch ex As Exception
            ErrMsg = ex.Message
            If Not s Is Nothing Then s.Close()
            Call WriteLog("Email could not be sent to " & MailTo & ": " & ex.Message, "CTestCaseEmail.Mail")
            Return False
        End Try

    End Function

End Class
