''' <summary>
''' Holds 56 signed measurement fields that Actualiza fills, by fixed position, from an unsigned
''' response array of at least 56 entries. The indices run in blocks of three for phases A, B and C.
''' Bypass, input and output each give voltage, current, frequency and power factor, followed by
''' output kVA, kW, kVAR and load percent. Indices 48 to 55 hold the eight single environment and
''' battery values. Values are stored as received, with no scaling.
''' </summary>
Public Class CMedidas

    Public BypassVoltPh_A As Integer
    Public BypassVoltPh_B As Integer
    Public BypassVoltPh_C As Integer
    Public BypassCurrentPh_A As Integer
    Public BypassCurrentPh_B As Integer
    Public BypassCurrentPh_C As Integer
    Public BypassFrequencyPh_A As Integer
    Public BypassFrequencyPh_B As Integer
    Public BypassFrequencyPh_C As Integer
    Public BypassPF_A As Integer
    Public BypassPF_B As Integer
    Public BypassPF_C As Integer
    Public InputVoltPh_A As Integer
    Public InputVoltPh_B As Integer
    Public InputVoltPh_C As Integer
    Public InputCurrentPh_A As Integer
    Public InputCurrentPh_B As Integer
    Public InputCurrentPh_C As Integer
    Public InputFrecuencyPh_A As Integer
    Public InputFrecuencyPh_B As Integer
    Public InputFrecuencyPh_C As Integer
    Public InputPF_A As Integer
    Public InputPF_B As Integer
    Public InputPF_C As Integer
    Public OutputVoltPh_A As Integer
    Public OutputVoltPh_B As Integer
    Public OutputVoltPh_C As Integer
    Public OutputCurrentPh_A As Integer
    Public OutputCurrentPh_B As Integer
    Public OutputCurrentPh_C As Integer
    Public OutputFrecuencyPh_A As Integer
    Public OutputFrecuencyPh_B As Integer
    Public OutputFrecuencyPh_C As Integer
    Public OutputPf_A As Integer
    Public OutputPf_B As Integer
    Public OutputPf_C As Integer
    Public OutputKVAPh_A As Integer
    Public OutputKVAPh_B As Integer
    Public OutputKVAPh_C As Integer
    Public OutputKWPh_A As Integer
    Public OutputKWPh_B As Integer
    Public OutputKWPh_C As Integer
    Public OutputKVARPh_A As Integer
    Public OutputKVARPh_B As Integer
    Public OutputKVARPh_C As Integer
    Public LoadPercentPh_A As Integer
    Public LoadPercentPh_B As Integer
    Public LoadPercentPh_C As Integer
    Public EnvironmentTemperature As Integer
    Public BatteryVoltPositive As Integer
    Public BatteryVoltNegative As Integer
    Public BatteryCurrentPositive As Integer
    Public BatteryCurrentNegative As Integer
    Public BatteryTemperature As Integer
    Public BatteryRemainTime As Integer
    Public BatteryCapacity As Integer


    Public Sub New()


    End Sub

    ''' <summary>
    ''' Index i of response goes to the i-th declared field, so phase block k (counting from 0)
    ''' starts at 3 × k; for example, OutputVoltPh_A is block 8, index 24. A null array throws
    ''' NullReferenceException. An array shorter than 56 throws IndexOutOfRangeException partway
    ''' through, leaving the earlier fields updated while the rest keep the previous call's values.
    ''' </summary>
    Sub Actualiza(response() As UInteger)

        ' Each UInteger is implicitly converted to Integer. A value up to 2147483647 keeps its
        ' number, so a reading sent as 65531 stays 65531 and is not read as negative. A larger
        ' value raises OverflowException unless integer overflow checks are turned off.
        BypassVoltPh_A = response(0)
        BypassVoltPh_B = response(1)
        BypassVoltPh_C = response(2)
        BypassCurrentPh_A = response(3)
        BypassCurrentPh_B = response(4)
        BypassCurrentPh_C = response(5)
        BypassFrequencyPh_A = response(6)
        BypassFrequencyPh_B = response(7)
        BypassFrequencyPh_C = response(8)
        BypassPF_A = response(9)
        BypassPF_B = response(10)
        BypassPF_C = response(11)
        InputVoltPh_A = response(12)
        InputVoltPh_B = response(13)
        InputVoltPh_C = response(14)
        InputCurrentPh_A = response(15)
        InputCurrentPh_B = response(16)
        InputCurrentPh_C = response(17)
        InputFrecuencyPh_A = response(18)
        InputFrecuencyPh_B = response(19)
        InputFrecuencyPh_C = response(20)
        InputPF_A = response(21)
        InputPF_B = response(22)
        InputPF_C = response(23)
        OutputVoltPh_A = response(24)
        OutputVoltPh_B = response(25)
        OutputVoltPh_C = response(26)
        OutputCurrentPh_A = response(27)
        OutputCurrentPh_B = response(28)
        OutputCurrentPh_C = response(29)
        OutputFrecuencyPh_A = response(30)
        OutputFrecuencyPh_B = response(31)
        OutputFrecuencyPh_C = response(32)
        OutputPf_A = response(33)
        OutputPf_B = response(34)
        OutputPf_C = response(35)
        OutputKVAPh_A = response(36)
        OutputKVAPh_B = response(37)
        OutputKVAPh_C = response(38)
        OutputKWPh_A = response(39)
        OutputKWPh_B = response(40)
        OutputKWPh_C = response(41)
        OutputKVARPh_A = response(42)
        OutputKVARPh_B = response(43)
        OutputKVARPh_C = response(44)
        LoadPercentPh_A = response(45)
        LoadPercentPh_B = response(46)
        LoadPercentPh_C = response(47)
        ' From here on, each index holds a single value instead of a per-phase triple.
        EnvironmentTemperature = response(48)
        BatteryVoltPositive = response(49)
        BatteryVoltNegative = response(50)
        BatteryCurrentPositive = response(51)
        BatteryCurrentNegative = response(52)
        BatteryTemperature = response(53)
        BatteryRemainTime = response(54)
        BatteryCapacity = response(55)

    End Sub

End Class
