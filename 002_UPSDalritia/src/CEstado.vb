''' <summary>
''' Holds ten unsigned status values that Actualiza copies unchanged, by fixed position, out of a
''' response array.
''' </summary>
Public Class CEstado


    'definición de variables de estado onca

    Public LoadOnSource As UInteger
    Public BatteryStatus As UInteger
    Public BatteryConnectStatus As UInteger
    Public MaintainCbStatus As UInteger
    Public EPO As UInteger
    Public InvOnLess As UInteger
    Public GeneratorInput As UInteger
    Public InputFail As UInteger

    Public BatteryEOD As UInteger
    Public BatteryVoltLow As UInteger

    Public Sub New()
    End Sub

    Public Sub Actualiza(response() As UInteger)

        LoadOnSource = response(0)
        BatteryStatus = response(1)
        BatteryConnectStatus = response(2)
        MaintainCbStatus = response(3)
        EPO = response(4)
        InvOnLess = response(5)
        GeneratorInput = response(6)
        InputFail = response(7)

        ' Indices 8 to 15 and 17 to 25 are skipped, so the array needs at least 27 entries; a
        ' shorter array throws IndexOutOfRangeException here, after the first eight fields have
        ' already been overwritten.
        BatteryEOD = response(16)
        BatteryVoltLow = response(26)

    End Sub

End Class
