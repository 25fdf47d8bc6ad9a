Imports System.IO
Imports System.IO.Ports
Imports UPSDalritia

''' <summary>
''' modbusASCII solo, con la prueba al otro lado del pseudo-terminal.
''' </summary>
Public Class PruebasModbus

    <Fact>
    Public Sub SendFc3_EnviaLaTramaYLeeLosRegistrosDeLaRespuesta()
        Using objOtroLado As New Socat(Path.Combine(CarpetaTemporal(), "COM1"))
            Dim m As New modbusASCII
            Assert.True(m.Open(objOtroLado.Enlace, 9600, 8, Parity.None, StopBits.One))
            Dim res() As UInteger = {}
            Dim strRespuesta As String = ""
            ' SendFc3 waits for the reply, so it runs on a task while the test plays the device.
            ' Slave 1, function 3, start 1 and count 80 become 01 03 0001 0050, and the LRC AB is
            ' the two's complement of 01+03+00+01+00+50 = 0x55.
            Dim objEnvio = Threading.Tasks.Task.Run(Function() m.SendFc3(1, 3, 1, 80, res, strRespuesta))
            Assert.Equal(":010300010050AB", objOtroLado.LeeLinea())
            ' The reply has byte count 04 and registers 08FD = 2301 and 1388 = 5000. The byte sum
            ' is 0x1A8, and the two's complement of its low byte A8 gives LRC 58.
            objOtroLado.Escribe(":01030408FD138858" & vbCrLf)
            Assert.True(objEnvio.Wait(15000) AndAlso objEnvio.Result, m.modbusStatus)
            Assert.Equal(82, res.Length)
            ' Only two registers come back, so the third entry is 0.
            Assert.Equal(New UInteger() {2301, 5000, 0}, res.Take(3).ToArray())
            Assert.True(m.Close())
            ' After Close, the call fails at once and sets this status.
            Assert.False(m.SendFc3(1, 4, 81, 80, res, strRespuesta))
            Assert.Equal("Puerto Serie no abierto", m.modbusStatus)
        End Using
    End Sub

    <Fact>
    Public Sub SendFc3_RespuestaDeExcepcionConLRCErroneoOCortaDevuelveFalse()
        Using objOtroLado As New Socat(Path.Combine(CarpetaTemporal(), "COM1"))
            Dim m As New modbusASCII
            Assert.True(m.Open(objOtroLado.Enlace, 9600, 8, Parity.None, StopBits.One))
            ' The three replies are an exception reply (function 0x83, code 02, with a correct LRC
            ' 7A), the good reply with LRC E8 instead of 58, and a frame cut after the function
            ' code. Each must end in False.
            For Each strRespuesta As String In {":0183027A", ":01030408FD1388E8", ":0103FC"}
                Dim res() As UInteger = {}
                Dim strLeida As String = ""
                Dim objEnvio = Threading.Tasks.Task.Run(Function() m.SendFc3(1, 3, 1, 80, res, strLeida))
                ' The request is read and dropped so that the reply is sent only after it.
                objOtroLado.LeeLinea()
                objOtroLado.Escribe(strRespuesta & vbCrLf)
                Assert.True(objEnvio.Wait(15000), strRespuesta)
                Assert.False(objEnvio.Result, strRespuesta)
            Next
            m.Close()
        End Using
    End Sub

End Class
