' Stand-in del SAI: contesta por la entrada y salida estándar (unidas al puerto serie por socat) las
' peticiones Modbus ASCII de lectura, funciones 3 y 4, con los valores de un fichero de registros que
' se vuelve a leer en cada petición. Cada línea del fichero es "función registro valor"; "#" comenta.
' Uso: SAISimulado.exe [fichero de registros]
Imports System.Globalization
Imports System.IO

Module SAISimulado

    Sub Main(ByVal args() As String)
        Dim strFichero As String = If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "registros.txt"))
        Dim strPeticion As String = Console.In.ReadLine()
        While strPeticion IsNot Nothing
            Dim strRespuesta As String = Responde(strPeticion.Trim(), strFichero)
            If strRespuesta IsNot Nothing Then
                Console.Out.Write(strRespuesta & vbCrLf)
                Console.Out.Flush()
            End If
            strPeticion = Console.In.ReadLine()
        End While
    End Sub

    ''' <summary>
    ''' Trama de respuesta a una petición ":AAFFIIIINNNNLL", o Nothing si la trama no es válida (un
    ''' esclavo Modbus no contesta a una trama con el LRC erróneo).
    ''' </summary>
    Function Responde(ByVal pstrPeticion As String, ByVal pstrFichero As String) As String
        If Not pstrPeticion.StartsWith(":") OrElse pstrPeticion.Length <> 15 Then Return Nothing
        Dim arrBytes As Byte() = AHex(pstrPeticion.Substring(1))
        If arrBytes Is Nothing OrElse Lrc(arrBytes, 6) <> arrBytes(6) Then Return Nothing
        Dim bytFuncion As Byte = arrBytes(1)
        Dim intInicio As Integer = arrBytes(2) * 256 + arrBytes(3)
        Dim intCantidad As Integer = arrBytes(4) * 256 + arrBytes(5)
        Dim lstRespuesta As New List(Of Byte) From {arrBytes(0), bytFuncion}
        If bytFuncion <> 3 AndAlso bytFuncion <> 4 Then
            'Excepción 01: función no admitida
            lstRespuesta(1) = CByte(bytFuncion Or &H80)
            lstRespuesta.Add(1)
        Else
            Dim dicRegistros As Dictionary(Of Integer, Integer) = LeeRegistros(pstrFichero, bytFuncion)
            lstRespuesta.Add(CByte((intCantidad * 2) And 255))
            For intRegistro As Integer = intInicio To intInicio + intCantidad - 1
                Dim intValor As Integer = 0
                dicRegistros.TryGetValue(intRegistro, intValor)
                lstRespuesta.Add(CByte((intValor >> 8) And 255))
                lstRespuesta.Add(CByte(intValor And 255))
            Next
        End If
        lstRespuesta.Add(Lrc(lstRespuesta.ToArray(), lstRespuesta.Count))
        Return ":" & BitConverter.ToString(lstRespuesta.ToArray()).Replace("-", "")
    End Function

    Function LeeRegistros(ByVal pstrFichero As String, ByVal pbytFuncion As Byte) As Dictionary(Of Integer, Integer)
        Dim dicRegistros As New Dictionary(Of Integer, Integer)
        For Each strLinea As String In File.ReadAllLines(pstrFichero)
            Dim arrCampos As String() = strLinea.Split("#"c)(0).Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If arrCampos.Length = 3 AndAlso CInt(arrCampos(0)) = pbytFuncion Then
                dicRegistros(CInt(arrCampos(1))) = CInt(arrCampos(2)) And &HFFFF
            End If
        Next
        Return dicRegistros
    End Function

    Function AHex(ByVal pstrTexto As String) As Byte()
        Dim arrBytes(pstrTexto.Length \ 2 - 1) As Byte
        For i As Integer = 0 To arrBytes.Length - 1
            If Not Byte.TryParse(pstrTexto.Substring(i * 2, 2), NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, arrBytes(i)) Then Return Nothing
        Next
        Return arrBytes
    End Function

    ''' <summary>
    ''' LRC de Modbus ASCII: complemento a dos de la suma de los bytes, en 8 bits.
    ''' </summary>
    Function Lrc(ByVal parrBytes As Byte(), ByVal pintCantidad As Integer) As Byte
        Dim intSuma As Integer = 0
        For i As Integer = 0 To pintCantidad - 1
            intSuma += parrBytes(i)
        Next
        Return CByte((-intSuma) And 255)
    End Function

End Module
