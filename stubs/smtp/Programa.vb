' Substituto do servidor SMTP do provedor de e-mail: recebe as mensagens que o programa envia e
' grava cada uma, como veio (.eml com os anexos), na pasta dada.
' Uso: mono smtp.exe PORTA PASTA   (escuta em 127.0.0.1:PORTA)
Module Programa

    Sub Main(args As String())
        Dim pasta = args(1)
        Directory.CreateDirectory(pasta)
        Dim servidor As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        servidor.Start()
        Console.WriteLine("SMTP em 127.0.0.1:" & args(0) & ", mensagens em " & pasta)
        Do
            Dim cliente = servidor.AcceptTcpClient()
            Dim t As New Threading.Thread(Sub() Atender(cliente, pasta))
            t.Start()
        Loop
    End Sub

    ''' <summary>
    ''' Uma conversa SMTP: HELO/EHLO, MAIL, RCPT, DATA (até a linha "."), RSET, NOOP e QUIT.
    ''' </summary>
    Private Sub Atender(cliente As TcpClient, pasta As String)
        Dim latin1 = Text.Encoding.GetEncoding(28591)
        Using fluxo = cliente.GetStream(), leitor As New StreamReader(fluxo, latin1), escritor As New StreamWriter(fluxo, latin1)
            escritor.NewLine = vbCrLf
            escritor.AutoFlush = True
            escritor.WriteLine("220 localhost SMTP")
            Dim remetente = "", destinatarios As New List(Of String)
            Do
                Dim linha = leitor.ReadLine()
                If linha Is Nothing Then Exit Do
                Dim comando = linha.Split(" "c)(0).ToUpperInvariant()
                Select Case comando
                    ' EHLO gets one bare 250 line listing no extensions, so this stub offers
                    ' neither AUTH nor STARTTLS, and MAIL and RCPT below accept any address
                    ' without checking it, where a real provider's server can refuse.
                    Case "EHLO", "HELO" : escritor.WriteLine("250 localhost")
                    Case "MAIL" : remetente = linha.Substring(linha.IndexOf(":"c) + 1).Trim() : destinatarios.Clear() : escritor.WriteLine("250 OK")
                    Case "RCPT" : destinatarios.Add(linha.Substring(linha.IndexOf(":"c) + 1).Trim()) : escritor.WriteLine("250 OK")
                    Case "DATA"
                        If destinatarios.Count = 0 Then
                            escritor.WriteLine("503 RCPT antes de DATA")
                            Continue Do
                        End If
                        escritor.WriteLine("354 Termine com <CRLF>.<CRLF>")
                        Dim mensagem As New Text.StringBuilder
                        Do
                            linha = leitor.ReadLine()
                            If linha Is Nothing OrElse linha = "." Then Exit Do
                            mensagem.Append(If(linha.StartsWith(".."), linha.Substring(1), linha)).Append(vbCrLf)
                        Loop
                        Dim arquivo = Path.Combine(pasta, Date.Now.ToString("yyyyMMdd-HHmmss-fffffff") & ".eml")
                        File.WriteAllText(arquivo, "X-Envelope-From: " & remetente & vbCrLf & "X-Envelope-To: " & String.Join(", ", destinatarios) & vbCrLf & mensagem.ToString(), latin1)
                        escritor.WriteLine("250 OK " & Path.GetFileName(arquivo))
                    Case "RSET" : remetente = "" : destinatarios.Clear() : escritor.WriteLine("250 OK")
                    Case "NOOP" : escritor.WriteLine("250 OK")
                    Case "QUIT" : escritor.WriteLine("221 Tchau") : Exit Do
                    Case Else : escritor.WriteLine("502 Comando não implementado")
                End Select
            Loop
        End Using
        cliente.Close()
    End Sub

End Module
