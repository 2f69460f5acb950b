Public Class Aj_1060
    '
    '   Sends mail through the server named in the configuration record.
    '
    Public MailTo As String
    Public MailFrom As String
    Public Subject As String
    Public ErrMsg As String

    Public Function Aj_1065(ByVal Msg As String) As Boolean
        If RegTools.g.emUseCDO And RegTools.g.osPlatform = PlatformID.Win32NT Then
            Return Aj_1066(Msg)
        Else
            Return Aj_1071(Msg)
        End If
    End Function

    Public Function Aj_1066(ByVal Msg As String) As Boolean
        Dim msgForm As System.Web.Mail.MailMessage = New System.Web.Mail.MailMessage

        Try
            With msgForm
                .From = MailFrom
                .To = MailTo
                .Subject = Subject
                .Body = Msg
                .BodyFormat = System.Web.Mail.MailFormat.Text
                .Priority = System.Web.Mail.MailPriority.High
            End With
            System.Web.Mail.SmtpMail.SmtpServer = RegTools.g.emServer
            System.Web.Mail.SmtpMail.Send(msgForm)
            ErrMsg = aj_44.aj_227("aj_48")
            Return True
        Catch ex As Exception
            ErrMsg = ex.Message
            RegTools.WriteLog(aj_44.aj_227("aj_1068") & MailTo & aj_44.aj_227("aj_1069") & ex.Message, aj_44.aj_227("aj_1070"))
            Return False
        End Try

    End Function

    Public Function Aj_1071(ByVal Msg As String) As Boolean
        Dim IPep As Net.IPEndPoint
        Dim IPhe As Net.IPHostEntry
        Dim iByteCnt, iRData, iTimeOut As Integer
        Dim szMsgHdr As String
        Dim rData As Byte()
        Dim s As Net.Sockets.Socket
        Dim sRecv As String
        Dim vTmp As Object

        If RegTools.g.emUseLogon Then
            szMsgHdr = aj_44.aj_227("aj_1073") & vbCrLf & aj_44.aj_227("aj_1074") & vbCrLf _
                      & RegTools.Base64Encode(RegTools.g.emAccount.Trim) & vbCrLf & RegTools.Base64Encode(RegTools.g.emPassword.Trim) & vbCrLf
        Else
            szMsgHdr = aj_44.aj_227("aj_1075") & vbCrLf
        End If

        szMsgHdr &= aj_44.aj_227("aj_1076") & MailFrom & aj_44.aj_227("aj_1077") & vbCrLf & aj_44.aj_227("aj_1078") & MailTo & aj_44.aj_227("aj_1077") & vbCrLf & aj_44.aj_227("aj_1079") & vbCrLf _
            & aj_44.aj_227("aj_1080") & Format(Now, aj_44.aj_227("aj_298")) & vbCrLf _
            & aj_44.aj_227("aj_1081") & MailFrom & vbCrLf _
            & aj_44.aj_227("aj_1082") & MailTo & vbCrLf _
            & aj_44.aj_227("aj_1083") & Subject & vbCrLf _
            & aj_44.aj_227("aj_1084") & vbCrLf & vbCrLf & Msg & vbCrLf _
            & aj_44.aj_227("aj_288") & vbCrLf
        ReDim rData(1536)
        iTimeOut = RegTools.g.emTimeOut * 1000

        If RegTools.g.emServer.Trim = aj_44.aj_227("aj_48") Then
            ErrMsg = aj_44.aj_227("aj_1085")
            RegTools.WriteLog(aj_44.aj_227("aj_1086") & MailTo & aj_44.aj_227("aj_1087"), aj_44.aj_227("aj_1088"))
            Return False
        End If

        Try
            '
            '   Resolve server name.
            '
            IPhe = Net.Dns.Resolve(RegTools.g.emServer)
            '
            '   Attempt connect to the configured mail port.
            '
            IPep = New Net.IPEndPoint(IPhe.AddressList(0), RegTools.g.emPort)
            '
            '   Create sockets and send results.
            '
            s = New Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)
            s.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.SendTimeout, iTimeOut)
            s.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.ReceiveTimeout, iTimeOut)
            s.Connect(IPep)
            '
            '   Wait for response and check for error.
            '
            iRData = s.Receive(rData, UBound(rData), 0)

            If iRData > 0 Then
                sRecv = Left(New String(System.Text.Encoding.ASCII.GetChars(rData)), iRData)

                If Left(sRecv, 3) <> aj_44.aj_227("aj_549") Then
                    Err.Raise(-2147221502, aj_44.aj_227("aj_1089") & sRecv)
                End If
            End If
            '
            '   Send logon if one is required and wait for response.
            '
            iByteCnt = System.Text.Encoding.ASCII.GetByteCount(szMsgHdr)
            rData = System.Text.Encoding.ASCII.GetBytes(szMsgHdr)
            s.Send(rData, iByteCnt, 0)

            iRData = s.Receive(rData, UBound(rData), 0)
            '
            '  Check reply and kill relay loop if existing, so that second mail doesn't
            '  fail.
            '
            If iRData > 0 Then
                vTmp = Split(Left(New String(System.Text.Encoding.ASCII.GetChars(rData)), iRData), vbCrLf)

                If UBound(vTmp) > 0 Then
                    If Left(vTmp(UBound(vTmp) - 1), 3) = aj_44.aj_227("aj_1090") Then
                        iRData = 0
                        '   Logoff
                    ElseIf vTmp(UBound(vTmp) - 1) Like "[45]##*" Then
                        '   Refused (4xx or 5xx): the mail was not sent.
                        Err.Raise(-2147221502, aj_44.aj_227("aj_1089") & vTmp(UBound(vTmp) - 1))
                    End If
                End If
            End If
            iByteCnt = System.Text.Encoding.ASCII.GetByteCount(aj_44.aj_227("aj_557"))
            rData = System.Text.Encoding.ASCII.GetBytes(aj_44.aj_227("aj_557"))
            s.Send(rData, iByteCnt, 0)
            Try
                s.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.ReceiveTimeout, 2000)
                iRData = s.Receive(rData, UBound(rData), 0)
            Catch ex As Exception
                '
                '   Actually we should reach here if there is no response.
                '
            End Try
            '
            '   Terminate connection.
            '
            s.Shutdown(Net.Sockets.SocketShutdown.Both)
            s.Close()
            ErrMsg = aj_44.aj_227("aj_48")
            Return True
        Catch ex As Exception
            ErrMsg = ex.Message
            If Not s Is Nothing Then s.Close()
            RegTools.WriteLog(aj_44.aj_227("aj_1086") & MailTo & aj_44.aj_227("aj_1069") & ex.Message, aj_44.aj_227("aj_1088"))
            Return False
        End Try

    End Function

End Class
