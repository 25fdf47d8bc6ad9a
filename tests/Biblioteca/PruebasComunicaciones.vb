Imports System.IO
Imports System.IO.Ports
Imports System.Net
Imports System.Net.Mail
Imports System.Net.Sockets
Imports Welvetro.Comun.Utiles.IO.Puertos
Imports Welvetro.Comun.Utiles.Mail

''' <summary>
''' Puerto serie sobre un pseudo-terminal y correo contra un servidor SMTP local.
''' </summary>
Public Class PruebasComunicaciones

    ''' <summary>
    ''' Runs one PuertoSerie through open, send, receive and close against a socat pseudo-terminal,
    ''' then checks that a failed Abrir leaves the same object able to open once the device exists.
    ''' </summary>
    <Fact>
    Public Sub PuertoSerie_AbreEnviaRecibeYCierra()
        ' With the default STDIO side, what the port sends comes out of socat's standard output
        ' and what Escribe writes reaches the port; Dispose kills socat and deletes the link.
        Using objOtroLado As New Socat("/dev/ttyUSB97")
            Dim objConfig As New ConfigPuertoSerie With {.NombrePuerto = objOtroLado.Enlace, .Baudios = 9600, .Paridad = PuertoSerie.EParidad.Ninguno,
                                                         .BitsParada = StopBits.One, .ControlFlujo = PuertoSerie.EControlFlujo.Ninguno, .TiempoLectura = 100}
            Using objPuerto As New PuertoSerie(objConfig)
                Dim strRecibido As String = ""
                ' Appending lets the reply arrive split over several OnDatosRecibidos calls; the
                ' check below waits for the whole text.
                objPuerto.OnDatosRecibidos = Sub(s, e) strRecibido &= e.Datos
                objPuerto.Abrir()
                Assert.True(objPuerto.EstaAbierto)
                ' LeeLinea returns only on LF, so the vbLf passed here is what makes the line
                ' "hola" readable on the other side.
                Assert.True(objPuerto.Enviar("hola", vbLf))
                Assert.Equal("hola", objOtroLado.LeeLinea())
                objOtroLado.Escribe("respuesta")
                ' Espera pumps UI messages every 50 ms for up to 10 s; strRecibido is the failure
                ' message, so a partial reception is shown.
                Assert.True(Espera(Function() strRecibido = "respuesta", 10), strRecibido)
                objPuerto.Cerrar()
                Assert.False(objPuerto.EstaAbierto)
                Assert.Throws(Of PuertoSeriePuertoNoAbiertoException)(Function() objPuerto.Enviar("x"))
            End Using
        End Using
        ' No link exists yet at this path, so Abrir must fail, with
        ' PuertoSerieNombreIncorrectoException as the inner exception of the PuertoSerieException
        ' thrown.
        Dim objSinPuerto As New PuertoSerie(New ConfigPuertoSerie With {.NombrePuerto = "/dev/ttyUSB96"})
        Assert.IsType(Of PuertoSerieNombreIncorrectoException)(Assert.Throws(Of PuertoSerieException)(Sub() objSinPuerto.Abrir()).InnerException)
        ' Tras un Abrir fallido, otro Abrir lo vuelve a intentar
        Using objOtroLado As New Socat("/dev/ttyUSB96")
            ' Same object and configuration; it opens now because socat has created the link.
            objSinPuerto.Abrir()
            Assert.True(objSinPuerto.EstaAbierto)
            objSinPuerto.Cerrar()
        End Using
    End Sub

    ''' <summary>
    ''' Servidor SMTP mínimo en 127.0.0.1 que guarda el mensaje recibido.
    ''' </summary>
    Private Class ServidorSmtp
        ''' <summary>
        ''' Port 0 lets the system pick a free loopback port, which Puerto reads back after Start.
        ''' </summary>
        Public ReadOnly Escucha As New TcpListener(IPAddress.Loopback, 0)
        Public Mensaje As String
        Public ReadOnly Tarea As Threading.Tasks.Task

        Public Sub New()
            ' Listening starts before the task, so Puerto is valid and the client's connect is
            ' queued even if AcceptTcpClient has not run yet.
            Escucha.Start()
            Tarea = Threading.Tasks.Task.Run(Sub()
                                                 ' Serves exactly one connection, so a second Send
                                                 ' needs a new ServidorSmtp.
                                                 Using objCliente As TcpClient = Escucha.AcceptTcpClient(), objFlujo As NetworkStream = objCliente.GetStream()
                                                     Dim objLector As New StreamReader(objFlujo)
                                                     Dim objEscritor As New StreamWriter(objFlujo) With {.AutoFlush = True, .NewLine = vbCrLf}
                                                     objEscritor.WriteLine("220 pruebas")
                                                     Dim strLinea As String = objLector.ReadLine()
                                                     While strLinea IsNot Nothing
                                                         Dim strOrden As String = strLinea.ToUpperInvariant()
                                                         ' Commands match by prefix, case-insensitively;
                                                         ' every other command, such as EHLO, MAIL FROM or
                                                         ' RCPT TO, just gets 250.
                                                         If strOrden.StartsWith("DATA") Then
                                                             objEscritor.WriteLine("354 adelante")
                                                             Dim sb As New Text.StringBuilder
                                                             strLinea = objLector.ReadLine()
                                                             ' The body runs up to the lone "." line; lines are
                                                             ' stored as received, without undoing dot-stuffing.
                                                             While strLinea <> "."
                                                                 sb.AppendLine(strLinea)
                                                                 strLinea = objLector.ReadLine()
                                                             End While
                                                             Mensaje = sb.ToString()
                                                             objEscritor.WriteLine("250 recibido")
                                                         ElseIf strOrden.StartsWith("QUIT") Then
                                                             objEscritor.WriteLine("221 adios")
                                                             Exit While
                                                         Else
                                                             objEscritor.WriteLine("250 ok")
                                                         End If
                                                         strLinea = objLector.ReadLine()
                                                     End While
                                                 End Using
                                                 ' Releases the port once the session ends.
                                                 Escucha.Stop()
                                             End Sub)
        End Sub

        Public ReadOnly Property Puerto As Integer
            Get
                Return CType(Escucha.LocalEndpoint, IPEndPoint).Port
            End Get
        End Property
    End Class

    <Fact>
    Public Sub Correo_ConYSinAdjuntos()
        Dim objServidor As New ServidorSmtp
        Dim objCorreo As New SendMail("Monitor", "sai@localhost", New DatosServidorSmtp("127.0.0.1", "", "", objServidor.Puerto, False))
        Assert.Equal(SmtpStatusCode.Ok, objCorreo.Send("admin@localhost", "Aviso", "Fallo de entrada", False))
        ' Mensaje is written by the server task, so it is read only after the task has finished.
        Assert.True(objServidor.Tarea.Wait(10000))
        Assert.Contains("Subject: Aviso", objServidor.Mensaje)
        Assert.Contains("Fallo de entrada", objServidor.Mensaje)
        ' The first server stopped after its session, so a fresh one with its own port is swapped
        ' in through ServidorSmtp.
        objServidor = New ServidorSmtp
        objCorreo.ServidorSmtp = New DatosServidorSmtp("127.0.0.1", "", "", objServidor.Puerto, False)
        Dim objMensaje As New MailMessage
        objMensaje.Attachments.Add(New Attachment(New MemoryStream(Text.Encoding.ASCII.GetBytes("datos")), "informe.txt"))
        ' True sends the body as HTML, which the text/html check relies on.
        Assert.Equal(SmtpStatusCode.Ok, objCorreo.Send("admin@localhost", "Informe", "<b>adjunto</b>", True, objMensaje.Attachments))
        Assert.True(objServidor.Tarea.Wait(10000))
        Assert.Contains("informe.txt", objServidor.Mensaje)
        Assert.Contains("text/html", objServidor.Mensaje)
        ' Sin servidor SMTP configurado no se envía nada
        Assert.Equal(CType(0, SmtpStatusCode), New SendMail().Send("admin@localhost", "x", "y", False))
    End Sub

End Class
