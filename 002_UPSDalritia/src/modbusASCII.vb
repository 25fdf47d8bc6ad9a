Imports System.Globalization
Imports System.IO.Ports


Class modbusASCII
    Private sp As SerialPort = New SerialPort
    Public modbusStatus As String

    ''' <summary>
    ''' This empty finalizer does not close the port, so callers must call Close.
    ''' </summary>
    Protected Overrides Sub Finalize()
    End Sub

    Public Function Open(ByVal portName As String,
        ByVal baudRate As Integer, ByVal databits As Integer,
        ByVal parity As Parity, ByVal stopBits As StopBits) As Boolean

        'Verificamos si esta abierto el puerto con anterioridad
        If Not (sp.IsOpen = True) Then
            'Cargamos los parámetros del puerto serie
            sp.PortName = portName
            sp.BaudRate = baudRate
            sp.DataBits = databits
            sp.Parity = parity
            sp.StopBits = stopBits
            sp.ReadTimeout = 10000
            sp.WriteTimeout = 10000

            'Abrimos el Puerto
            Try
                sp.Open()
            Catch ex As Exception
                modbusStatus = "Error Abriendo Puerto " & portName & ": " & ex.Message
                ' Open returns False both on failure and when the port is already open. Only
                ' modbusStatus tells them apart.
                Return False
            End Try
            modbusStatus = portName & " Puerto Abierto Correctamente"
            Return True
        Else
            modbusStatus = portName & " Puerto ya Abierto"
            Return False

        End If
    End Function

    Public Function Close() As Boolean

        'Verificamos si esta abierto para proceder a cerrar
        If (sp.IsOpen = True) Then
            'Intentamos cerrar
            Try
                sp.Close()
            Catch ex As Exception
                modbusStatus = "Error Cerrando " & sp.PortName & ": " & ex.Message
                Return False
            End Try
            modbusStatus = sp.PortName & " Cerrado correctamente"
            ' Assigning to the function name sets the return value.
            Close = True
        Else
            modbusStatus = sp.PortName & " No está abierto"
            Close = False
        End If
    End Function

    Private Sub BuildMessage(ByVal address As Byte, ByVal type As Byte,
        ByVal start As UShort, ByVal registers As UShort,
        ByRef message() As Byte)

        Dim LRC As UShort
        'Formato de Modbus ASCII
        '<Start= :Byte de inicio>
        '<address> 2 bytes Hex asc >
        '<type> 2 Bytes Hex asc>'Function
        '<start> 4 bytes Hex ASC Bigendian >
        '<Registers> 4 bytes Hex ASC Bigendian>
        '<LRC> 2 bytes ASC<Dada como completo a 2 de + del valor en 8 bits\
        '<CRLf> 2 bytes ASC
        '##########################
        '# GENERACIÓN DE TRAMA MENSAJE MODBUS ASCII#
        '##########################

        '0<start> Byte 1; :Byte de inicio
        message(0) = Asc(":")
        '1top/2 bottom <address> Byte 2 y 3 valor asc de address
        message(1) = Asc(address.ToString("X2").Substring(0, 1))
        message(2) = Asc(address.ToString("X2").Substring(1, 1))
        '3top/4 bottom <type> Bytes 4 y 5
        message(3) = Asc(type.ToString("X2").Substring(0, 1))
        message(4) = Asc(type.ToString("X2").Substring(1, 1))
        '5top/8bottom <start> Bytes 6 8
        message(5) = Asc(start.ToString("X4").Substring(0, 1))
        message(6) = Asc(start.ToString("X4").Substring(1, 1))
        message(7) = Asc(start.ToString("X4").Substring(2, 1))
        message(8) = Asc(start.ToString("X4").Substring(3, 1))
        '9top/12 bottom <registers>
        message(9) = Asc(registers.ToString("X4").Substring(0, 1))
        message(10) = Asc(registers.ToString("X4").Substring(1, 1))
        message(11) = Asc(registers.ToString("X4").Substring(2, 1))
        message(12) = Asc(registers.ToString("X4").Substring(3, 1))
        Dim LRCH As UShort
        Dim LRCL As UShort
        ' The checksum adds start and registers as whole 16-bit values, not byte by byte. Example:
        ' address 1, type 3, start 0, registers 2 gives 6, and (-6 And 255) = 250, sent as "FA".
        LRCH = CUShort(address + type)
        LRCL = CUShort(LRCH + start)
        LRC = CUShort(LRCL + registers)
        '##########################################################
        '<REG-1 16 bits>=<address 8 bits> + <type 8bits>
        '<REG-2 16 bits>=<REG-1 16 bits>+<start>
        '<REG-3 16 bits>=<REG-2 16 bits> + <registers>
        '<LRC 16bits>=-1 * <REG-3 >
        '3 byte de <LRC> LSB <LRC> es complemento a 2
        '################################################
        '#Saco LRC  ASCII bytes 13y 14 #
        '################################################
        'Generar LRC no supere 255
        LRC = CUShort((-1 * LRC) And 255)
        '<LRC> LSB
        message(13) = Asc(LRC.ToString("X2").Substring(0, 1))
        message(14) = Asc(LRC.ToString("X2").Substring(1, 1))
        '15º char el carriage return
        message(15) = 13
        '16º char el line feed
        message(16) = 10
        '################################################

    End Sub

    Private Sub GetResponse(ByVal strCadena As String,
        ByRef response() As UInteger)

        Dim n As Integer = 0
        Dim i As Integer

        ' ReadLine strips the LF (SerialPort.NewLine defaults to "\n"), so the line ends in 2 LRC
        ' characters plus CR. The 7 leading characters are ':', the address, the function code and
        ' the byte count, 2 hex characters each.
        Try
            '################################################
            'Eliminamos los 7 caracteres iniciales de la cabecera   '
            '################################################
            strCadena = strCadena.Substring(7)

            '################################################
            'Eliminamos los últimos tres caracteres ( 2 LRC+ Cr+Lf   '
            '################################################
            strCadena = strCadena.Substring(0, strCadena.Length - 3)

            '################################################
            ' Extraemos los registros de 4 caracteres hex
            '################################################
            For i = 0 To strCadena.Length - 4 Step 4
                ' Each register is 4 hex characters parsed as an unsigned 16-bit value. SendFc3
                ' has already checked the reply's LRC.
                response(n) = UInt16.Parse(strCadena.Substring(i, 4), NumberStyles.AllowHexSpecifier)
                n += 1
            Next
        Catch ex As Exception
            ' Parse errors go to SendFc3, which returns False with the error in modbusStatus. n is
            ' the count of registers stored before the error.
            Throw New FormatException(n.ToString + ":" + ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The bytes of the reply line, its LRC included, add up to 0 in 8 bits.
    ''' </summary>
    Private Function LRCCorrecto(ByVal strCadena As String) As Boolean
        Dim intSuma As Integer = 0
        Dim strTrama As String = strCadena.TrimEnd(ControlChars.Cr)
        For i As Integer = 1 To strTrama.Length - 2 Step 2
            intSuma += Convert.ToInt32(strTrama.Substring(i, 2), 16)
        Next
        Return (intSuma And 255) = 0
    End Function

    ''' <summary>
    ''' start and registers are Byte here and are widened to UShort in BuildMessage, so only 0 to
    ''' 255 can be requested.
    ''' </summary>
    Public Function SendFc3(ByVal address As Byte, ByVal func As Byte,
        ByVal start As Byte, ByVal registers As Byte,
        ByRef response() As UInteger, ByRef strRespuesta As String) As Boolean
        ' 17 elements (0 to 16), matching the fixed frame BuildMessage fills: ':' + 12 hex
        ' characters + 2 LRC characters + CR + LF.
        Dim message(16) As Byte
        If sp.IsOpen Then

            '##########################
            ' LIMPIAR PUERTOS
            '##########################
            sp.DiscardOutBuffer()
            ' Stale input is dropped so that ReadLine returns the reply to this request, not an
            ' older line.
            sp.DiscardInBuffer()
            '################################################
            'Vaciar Buffer de salida y entrada '
            '################################################'

            ReDim response(1 + registers)

            '########################################################
            'LLAMAR A LA FUNCION BuildMessage() PARA GENERAR EL MENSAJE'
            '########################################################
            BuildMessage(address, func, start, registers, message)

            'Envío del mensaje en array de bytes
            Try
                sp.Write(message, 0, message.Length)
                ' ReadLine still blocks up to ReadTimeout (10 s). A timeout is caught below and
                ' returns False.
                Threading.Thread.Sleep(500)
                '----------------------------------------------
                'Leemos la trama de respuesta
                '----------------------------------------------
                strRespuesta = sp.ReadLine()
                ' A reply from another address or for another function (an exception reply has the
                ' function code plus &H80), or with a wrong LRC, carries no registers.
                If Not strRespuesta.StartsWith(":" & address.ToString("X2") & func.ToString("X2")) OrElse Not LRCCorrecto(strRespuesta) Then
                    modbusStatus = "Respuesta no válida: " & strRespuesta.Trim()
                    Return False
                End If
                '----------------------------------------------
                'extraemos los datos del string leido
                '----------------------------------------------
                GetResponse(strRespuesta, response)
            Catch ex As Exception
                modbusStatus = "Error al leer evento: " & ex.Message
                Return False
            End Try
            Return True
        Else
            modbusStatus = "Puerto Serie no abierto"
            Return False
        End If
    End Function

End Class
