Imports System.IO
Imports System.Text
Imports System.ComponentModel
Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Holds only Shared members. The private constructor below means the class is never instantiated.
''' </summary>
Public NotInheritable Class ConversorHelper
#Region "Constantes"
    ' Cadena de codificación ISO-8859-15
    Public Const CEncodingIso As String = "ISO-8859-15"

    ' Cadena de codificación UTF-8
    Public Const CEncodingUtf As String = "UTF-8"

    ' Cadena de codificación WINDOWS-1252
    Public Const CEncodingWindows As String = "WINDOWS-1252"

    ' Formato solo numérico
    Private Const CFormatoNumerico As String = "{0:n}"
#End Region

#Region "Constructor"
    Private Sub New()
    End Sub
#End Region

#Region "Métodos estáticos públicos"
    ''' <summary>
    ''' Convierte un String a Int
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <returns>Int parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToInt(ByVal pstrValor As String) As Integer
        Dim intRet As Integer = 0
        Dim intValor As Integer

        ' Null, empty, unparseable and out-of-range input all return 0, so a 0 result cannot be
        ' told apart from invalid text. Surrounding spaces are trimmed. A thousands separator is
        ' rejected, so "1,000" gives 0.
        If Not String.IsNullOrEmpty(pstrValor) AndAlso Integer.TryParse(pstrValor.Trim(), intValor) Then
            intRet = intValor
        End If

        Return intRet
    End Function

    ''' <summary>
    ''' Convierte un String a Int Nullable
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <returns>Int? parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToIntNullable(ByVal pstrValor As String) As Integer?
        ' This overload treats zero as a valid value; only unparseable input gives Nothing.
        Return StringToIntNullable(pstrValor, True)
    End Function

    ''' <summary>
    ''' Convierte un String a Int Nullable con la posibilidad de considerar El Cero como nulo
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <param name="pbolCeroValido">Define si el cero es valido o debe ser considerado nulo</param>
    ''' <returns>Int? parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToIntNullable(ByVal pstrValor As String, ByVal pbolCeroValido As Boolean) As Integer?
        Dim intRet As Integer? = Nothing
        Dim intValor As Integer

        If Not String.IsNullOrEmpty(pstrValor) AndAlso Integer.TryParse(pstrValor.Trim(), intValor) Then
            intRet = intValor
        End If

        ' The zero check runs after parsing, so "0", "-0" and "000" all become Nothing when
        ' pbolCeroValido is False.
        If Not pbolCeroValido Then
            If intRet.HasValue Then
                If intRet = 0 Then intRet = Nothing
            End If
        End If

        Return intRet
    End Function

    ''' <summary>
    ''' Convierte un String a Short
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <returns>Short parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToShort(ByVal pstrValor As String) As Short
        Dim shoRet As Short = 0
        Dim shoValor As Short

        ' Short accepts -32768 to 32767 only, so "40000" returns 0.
        If Not String.IsNullOrEmpty(pstrValor) AndAlso Short.TryParse(pstrValor.Trim(), shoValor) Then
            shoRet = shoValor
        End If

        Return shoRet
    End Function

    ''' <summary>
    ''' Convierte un String a Short Nullable
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <returns>Short? parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToShortNullable(ByVal pstrValor As String) As Short?
        Return StringToShortNullable(pstrValor, True)
    End Function

    ''' <summary>
    ''' Convierte un String a Short Nullable con la posibilidad de considerar El Cero como nulo
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <param name="pbolCeroValido">Define si el cero es valido o debe ser considerado nulo</param>
    ''' <returns>Short? parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToShortNullable(ByVal pstrValor As String, ByVal pbolCeroValido As Boolean) As Short?
        Dim shoRet As Short? = Nothing
        Dim shoValor As Short

        If Not String.IsNullOrEmpty(pstrValor) AndAlso Short.TryParse(pstrValor.Trim(), shoValor) Then
            shoRet = shoValor
        End If

        If Not pbolCeroValido Then
            If shoRet.HasValue Then
                If shoRet = 0 Then shoRet = Nothing
            End If
        End If

        Return shoRet
    End Function

    ''' <summary>
    ''' Convierte un String a Byte
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <returns>Byte parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToByte(ByVal pstrValor As String) As Byte
        Dim bytRet As Byte = 0
        Dim bytValor As Byte

        ' Byte accepts 0 to 255 only, so "300" or "-1" returns 0.
        If Not String.IsNullOrEmpty(pstrValor) AndAlso Byte.TryParse(pstrValor.Trim(), bytValor) Then
            bytRet = bytValor
        End If

        Return bytRet
    End Function

    ''' <summary>
    ''' Convierte un String a Byte Nullable
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <returns>Byte? parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToByteNullable(ByVal pstrValor As String) As Byte?
        Return StringToByteNullable(pstrValor, True)
    End Function

    ''' <summary>
    ''' Convierte un String a Byte Nullable con la posibilidad de considerar El Cero como nulo
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <param name="pbolCeroValido">Define si el cero es valido o debe ser considerado nulo</param>
    ''' <returns>Byte? parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToByteNullable(ByVal pstrValor As String, ByVal pbolCeroValido As Boolean) As Byte?
        Dim bytRet As Byte? = Nothing
        Dim bytValor As Byte

        If Not String.IsNullOrEmpty(pstrValor) AndAlso Byte.TryParse(pstrValor.Trim(), bytValor) Then
            bytRet = bytValor
        End If

        If Not pbolCeroValido Then
            If bytRet.HasValue Then
                If bytRet = 0 Then bytRet = Nothing
            End If
        End If

        Return bytRet
    End Function

    ''' <summary>
    ''' Convierte un String a Decimal
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <returns>Decimal parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToDecimal(ByVal pstrValor As String) As Decimal
        Dim decRet As Decimal = 0
        Dim decValor As Decimal

        ' Parsing follows the current culture. Under a culture with a comma as decimal separator,
        ' "2,5" gives 2.5, and group separators such as "1.234,56" are accepted.
        If Not String.IsNullOrEmpty(pstrValor) AndAlso Decimal.TryParse(pstrValor.Trim(), decValor) Then
            decRet = decValor
        End If

        Return decRet
    End Function

    ''' <summary>
    ''' Convierte un String a Decimal Nullable
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <returns>Decimal? parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToDecimalNullable(ByVal pstrValor As String) As Decimal?
        Return StringToDecimalNullable(pstrValor, True)
    End Function

    ''' <summary>
    ''' Convierte un String a Decimal Nullable con la posibilidad de considerar El Cero como nulo
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <param name="pbolCeroValido">Define si el cero es valido o debe ser considerado nulo</param>
    ''' <returns>Decimal? parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToDecimalNullable(ByVal pstrValor As String, ByVal pbolCeroValido As Boolean) As Decimal?
        Dim decRet As Decimal? = Nothing
        Dim decValor As Decimal

        If Not String.IsNullOrEmpty(pstrValor) AndAlso Decimal.TryParse(pstrValor.Trim(), decValor) Then
            decRet = decValor
        End If

        If Not pbolCeroValido Then
            If decRet.HasValue Then
                If decRet = 0 Then decRet = Nothing
            End If
        End If

        Return decRet
    End Function

    ''' <summary>
    ''' Convierte un String a Double
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <returns>Double parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToDouble(ByVal pstrValor As String) As Double
        Dim dblRet As Double = 0
        Dim dblValor As Double

        ' The default Double styles allow exponents, so "1e3" parses to 1000.
        If Not String.IsNullOrEmpty(pstrValor) AndAlso Double.TryParse(pstrValor.Trim(), dblValor) Then
            dblRet = dblValor
        End If

        Return dblRet
    End Function

    ''' <summary>
    ''' Convierte un String a Double Nullable
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <returns>Double? parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToDoubleNullable(ByVal pstrValor As String) As Double?
        Return StringToDoubleNullable(pstrValor, True)
    End Function

    ''' <summary>
    ''' Convierte un String a Double Nullable con la posibilidad de considerar El Cero como nulo
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <param name="pbolCeroValido">Define si el cero es valido o debe ser considerado nulo</param>
    ''' <returns>Double? parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToDoubleNullable(ByVal pstrValor As String, ByVal pbolCeroValido As Boolean) As Double?
        Dim dblRet As Double? = Nothing
        Dim dblValor As Double

        If Not String.IsNullOrEmpty(pstrValor) AndAlso Double.TryParse(pstrValor.Trim(), dblValor) Then
            dblRet = dblValor
        End If

        If Not pbolCeroValido Then
            If dblRet.HasValue Then
                ' A negative zero compares equal to 0, so it is also turned into Nothing.
                If dblRet = 0 Then dblRet = Nothing
            End If
        End If

        Return dblRet
    End Function

    ''' <summary>
    ''' Convierte un String a DateTime
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <returns>DateTime parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToDateTime(ByVal pstrValor As String) As DateTime
        Dim datRet As DateTime = DateTime.MinValue
        Dim datValor As DateTime

        ' Dates are read with the current culture, so "01/02/2020" is 1 February under day-first
        ' cultures and 2 January under month-first ones. Unparseable text returns
        ' DateTime.MinValue, the same value as a parsed minimum date.
        If Not String.IsNullOrEmpty(pstrValor) AndAlso DateTime.TryParse(pstrValor.Trim(), datValor) Then
            datRet = datValor
        End If

        Return datRet
    End Function

    ''' <summary>
    ''' Convierte un String a DateTime Nullable
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <returns>DateTime? parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToDateTimeNullable(ByVal pstrValor As String) As DateTime?
        Dim datRet As DateTime? = Nothing
        Dim datValor As DateTime

        If Not String.IsNullOrEmpty(pstrValor) AndAlso DateTime.TryParse(pstrValor.Trim(), datValor) Then
            datRet = datValor
        End If

        Return datRet
    End Function

    ''' <summary>
    ''' Convierte un String a Boolean
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir(Sí, SI, 1)</param>
    ''' <returns>Boolean parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToBoolean(ByVal pstrValor As String) As Boolean
        Dim bolRet As Boolean = False
        Dim bolValor As Boolean

        If Not String.IsNullOrEmpty(pstrValor) Then
            ' The comparisons do not trim, so " true" matches neither branch and gives False.
            ' "True" and "False" are matched case-insensitively before Boolean.TryParse runs.
            If pstrValor.ToUpper(CultureInfo.CurrentCulture).Equals([Boolean].TrueString.ToUpper(CultureInfo.CurrentCulture)) OrElse pstrValor.ToUpper(CultureInfo.CurrentCulture).Equals([Boolean].FalseString.ToUpper(CultureInfo.CurrentCulture)) Then
                If [Boolean].TryParse(pstrValor, bolValor) Then
                    bolRet = bolValor
                End If
            ElseIf pstrValor.ToUpper(CultureInfo.CurrentCulture).Equals("SI") OrElse pstrValor.ToUpper(CultureInfo.CurrentCulture).Equals("SÍ") OrElse pstrValor.Equals("1") Then
                bolRet = True
            End If
        End If

        Return bolRet
    End Function

    ''' <summary>
    ''' Convierte un String que representa un valor Decimal a un String con formato. Con lo que casi siempre se tendrán 2 decimales.
    ''' Si pstrValor es nulo, vacío, o cero, devuelve un String.Empty
    ''' </summary>
    ''' <param name="pstrValor">Valor numérico que se convertirá a String</param>
    ''' <returns>Valor convertido a String formateado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringDecimalToStringFormateado(ByVal pstrValor As String) As String
        ' With pbolSinNulos True and pbolCeroValido False, a zero, empty or unparseable input
        ' returns String.Empty, never Nothing.
        Return StringDecimalToStringFormateado(pstrValor, True, False, Nothing)
    End Function

    ''' <summary>
    ''' Función de conversión de un String que representa un valor Decimal, con la posibilidad de colocarle los decimales necesarios
    ''' Si pstrValor es nulo, vacío, o cero, devuelve un String.Empty
    ''' </summary>
    ''' <param name="pstrValor">Valor numérico que se convertirá a String</param>
    ''' <param name="pshoDecimales">Los de decimales que queremos que tenga el valor de retorno</param>
    ''' <returns>Valor convertido a String formateado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringDecimalToStringFormateado(ByVal pstrValor As String, ByVal pshoDecimales As Short?) As String
        Return StringDecimalToStringFormateado(pstrValor, True, False, pshoDecimales)
    End Function

    ''' <summary>
    ''' Con este método hacemos una conversión de String a String de un valor decimal.
    ''' Para que aparezcan todos los decimales necesarios.
    ''' </summary>
    ''' <param name="pstrValor">String que tiene el importe que vamos a convertir</param>
    ''' <param name="pbolSinNulos">El valor de retorno será String.empty, en lugar de Nothing</param>
    ''' <param name="pbolCeroValido">Tenemos la posibilidad de que si es cero, no se considere válido</param>
    ''' <returns>String que tiene el importe que deseamos</returns>
    ''' <remarks></remarks>
    Public Shared Function StringDecimalToStringFormateado(ByVal pstrValor As String, ByVal pbolSinNulos As Boolean, ByVal pbolCeroValido As Boolean) As String
        Return StringDecimalToStringFormateado(pstrValor, pbolSinNulos, pbolCeroValido, Nothing)
    End Function

    ''' <summary>
    ''' Función de conversión de un String que representa un valor Decimal.
    ''' Con la posibilidad de que si es cero, no se considere válido, y con la indicación de los decimales necesarios
    ''' Si pstrValor es nulo, o vacío, y pbolSinNulos = True, devuelve String.Empty. Sino, se comprueba pbolCeroValido
    ''' </summary>
    ''' <param name="pstrValor">String que tiene el importe que vamos a convertir</param>
    ''' <param name="pbolSinNulos">El valor de retorno será String.empty, en lugar de Nothing</param>
    ''' <param name="pbolCeroValido">En caso de que cero sea nulo, debemos indicarlo</param>
    ''' <param name="pshoDecimales">Los de decimales que queremos que tenga el valor de retorno</param>
    ''' <returns>String que tiene el importe</returns>
    ''' <remarks></remarks>
    Public Shared Function StringDecimalToStringFormateado(ByVal pstrValor As String, ByVal pbolSinNulos As Boolean, ByVal pbolCeroValido As Boolean, ByVal pshoDecimales As Short?) As String
        Dim strRet As String = Nothing
        Dim decValor As New Decimal()

        decValor = StringToDecimal(pstrValor)

        ' Unparseable text yields 0 from StringToDecimal, so it is treated exactly like a zero.
        ' With pbolCeroValido True, a null or empty input also formats as zero, e.g. "0.00" under
        ' en-US. With pbolCeroValido False, zero and empty both fall to the branch below.
        If (Not String.IsNullOrEmpty(pstrValor) AndAlso decValor <> 0) OrElse (pbolCeroValido AndAlso decValor = 0) Then
            ' Formato de la cadena de retorno 
            Dim strFormato As String = CFormatoNumerico

            If pshoDecimales IsNot Nothing Then
                strFormato = "{0:n" + pshoDecimales.ToString + "}"
            End If

            ' "{0:n}" uses the culture's NumberDecimalDigits and group separator. With
            ' pshoDecimales = 3 and value 1234.5 under en-US the result is "1,234.500". Without
            ' pshoDecimales it is "1,234.50".
            strRet = String.Format(CultureInfo.CurrentCulture, strFormato, decValor)
        ElseIf pbolSinNulos Then
            ' Como no es válido el valor, tenemos que ver si queremos que
            ' el valor a retornar sea Nothing o String.Empty
            strRet = String.Empty
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Método que pasa el String codificado con ISO_8859_15 a formato String
    ''' </summary>
    ''' <param name="pstrTexto">String codificado recibido</param>
    ''' <returns>String en ASCII</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToEncodingString(ByVal pstrTexto As String) As String
        Return StringToEncodingString(pstrTexto, CEncodingIso)
    End Function

    ''' <summary>
    ''' Método que pasa el String codificado con X a formato String
    ''' </summary>
    ''' <param name="pstrTexto">String codificado recibido</param>
    ''' <param name="pstrEncoding">Tipo de codificación</param>
    ''' <returns>String en ASCII</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToEncodingString(ByVal pstrTexto As String, ByVal pstrEncoding As String) As String
        Dim strTexto As String = pstrTexto

        ' The HTML non-breaking-space entity, with surrounding spaces trimmed, is handled like
        ' empty input and returns Nothing instead of being decoded.
        If Not String.IsNullOrEmpty(pstrTexto) AndAlso Not strTexto.Trim.Equals("&nbsp;") Then
            ' Descodifica el string en la codificación indicada
            strTexto = Encoding.GetEncoding(pstrEncoding).GetString(Convert.FromBase64String(pstrTexto))
        Else
            strTexto = Nothing
        End If

        Return strTexto
    End Function

    ''' <summary>
    ''' Método de conversión de String a String?
    ''' </summary>
    ''' <param name="pstrValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToStringNullable(ByVal pstrValor As String) As String
        Dim strRet As String = Nothing
        ' Empty text is turned into Nothing. Whitespace-only text is returned unchanged.
        If Not String.IsNullOrEmpty(pstrValor) Then
            strRet = pstrValor
        End If
        Return strRet
    End Function

    ''' <summary>
    ''' Método de conversión de String a String. Si es Nothing este devuelve String.Empty
    ''' </summary>
    ''' <param name="pstrValor"></param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function StringNullableToString(ByVal pstrValor As String) As String
        Dim strRet As String = String.Empty
        ' Both Nothing and empty text return String.Empty.
        If Not String.IsNullOrEmpty(pstrValor) Then
            strRet = pstrValor
        End If
        Return strRet
    End Function

    ''' <summary>
    ''' Método de conversión de Int? a String
    ''' </summary>
    ''' <param name="pintValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function IntNullableToString(ByVal pintValor As Integer?, ByVal pbolSinNulos As Boolean) As String
        Dim strRet As String = Nothing

        ' Without pbolSinNulos, a missing value returns Nothing rather than String.Empty. The
        ' value itself is written without group separators.
        If pintValor.HasValue Then
            strRet = pintValor.ToString
        ElseIf pbolSinNulos Then
            strRet = String.Empty
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Método de conversión de Int? a String
    ''' </summary>
    ''' <param name="pintValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function IntNullableToString(ByVal pintValor As Integer?) As String
        Return IntNullableToString(pintValor, False)
    End Function

    ''' <summary>
    ''' Método de conversión de Short? a String
    ''' </summary>
    ''' <param name="pshoValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function ShortNullableToString(ByVal pshoValor As Short?, ByVal pbolSinNulos As Boolean) As String
        Dim strRet As String = Nothing

        If pshoValor.HasValue Then
            strRet = pshoValor.ToString
        ElseIf pbolSinNulos Then
            strRet = String.Empty
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Método de conversión de Short? a String
    ''' </summary>
    ''' <param name="pshoValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function ShortNullableToString(ByVal pshoValor As Short?) As String
        Return ShortNullableToString(pshoValor, False)
    End Function

    ''' <summary>
    ''' Método de conversión de Byte? a String
    ''' </summary>
    ''' <param name="pbytValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function ByteNullableToString(ByVal pbytValor As Byte?, ByVal pbolSinNulos As Boolean) As String
        Dim strRet As String = Nothing

        If pbytValor.HasValue Then
            strRet = pbytValor.ToString
        ElseIf pbolSinNulos Then
            strRet = String.Empty
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Método de conversión de Byte a String
    ''' </summary>
    ''' <param name="pbytValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function ByteNullableToString(ByVal pbytValor As Byte?) As String
        Return ByteNullableToString(pbytValor, False)
    End Function

    ''' <summary>
    ''' Método de conversión de Decimal a String
    ''' Si pbolFormateado = True, devuelve, por ejemplo, "234,56"
    ''' Si pbolFormateado = False, devuelve, por ejemplo, "234,5623548"
    ''' </summary>
    ''' <param name="pdecValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function DecimalToString(ByVal pdecValor As Decimal) As String
        Return DecimalToString(pdecValor, True)
    End Function

    ''' <summary>
    ''' Función que devuelve un importe, en formato String y parseado a "{0:n}"
    ''' Si pdecValor es nulo, vacío, o cero, devuelve un String.Empty, y no nulo
    ''' </summary>
    ''' <param name="pdecValor">Valor numérico que se convertirá a String</param>
    ''' <param name="pbolFormateado">True: importe con 2 decimales sí o sí, False: importe como viene</param>
    ''' <returns>Importe en formato String y "{0:n}"</returns>
    ''' <remarks></remarks>
    Public Shared Function DecimalToString(ByVal pdecValor As Decimal, ByVal pbolFormateado As Boolean) As String
        Dim strRet As String = Nothing

        If pbolFormateado Then
            ' Un resultado con 2 decimales sí o sí
            strRet = String.Format(CultureInfo.CurrentCulture, CFormatoNumerico, pdecValor)
        Else
            ' Dependiendo de cuantos decimales tenga la variable pdecValor, esos mismos tendrá el String resultante
            strRet = pdecValor.ToString(CultureInfo.CurrentCulture)
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Método de conversión de Decimal? a String con los decimales necesrios
    ''' </summary>
    ''' <param name="pdecValor">Valor a convertir</param>
    ''' <returns>String parseado, con decimales</returns>
    ''' <remarks></remarks>
    Public Shared Function DecimalNullableToString(ByVal pdecValor As Decimal?, ByVal pbolSinNulos As Boolean, ByVal pbolFormateado As Boolean) As String
        Dim strRet As String = Nothing

        If pdecValor.HasValue Then
            If pbolFormateado Then
                ' Un resultado con 2 decimales sí o sí
                strRet = String.Format(CultureInfo.CurrentCulture, CFormatoNumerico, pdecValor)
            Else
                ' Dependiendo de cuantos decimales tenga la variable pdecValor, esos mismos tendrá el String resultante
                strRet = pdecValor.ToString
            End If
        ElseIf pbolSinNulos Then
            strRet = String.Empty
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Método de conversión de Decimal? a String(Con formatación numérica 0.00)
    ''' </summary>
    ''' <param name="pdecValor">En formato Decimal?</param>
    ''' <returns>String? parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function DecimalNullableToString(ByVal pdecValor As Decimal?) As String
        Return DecimalNullableToString(pdecValor, False, True)
    End Function

    ''' <summary>
    ''' Método de conversión de Decimal? a String(Con formatación numérica 0.00)
    ''' </summary>
    ''' <param name="pdecValor">En formato Decimal?</param>
    ''' <param name="pbolSinNulos">El valor devuelto será String.empty, en lugar de Nothing</param>
    ''' <returns>String? parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function DecimalNullableToString(ByVal pdecValor As Decimal?, ByVal pbolSinNulos As Boolean) As String
        Return DecimalNullableToString(pdecValor, pbolSinNulos, True)
    End Function

    ''' <summary>
    ''' Método de conversión de Double? a String
    ''' </summary>
    ''' <param name="pdblValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function DoubleNullableToString(ByVal pdblValor As Double?, ByVal pbolSinNulos As Boolean, ByVal pbolFormateado As Boolean) As String
        Dim strRet As String = Nothing

        If pdblValor.HasValue Then
            If pbolFormateado Then
                ' Un resultado con 2 decimales sí o sí
                strRet = String.Format(CultureInfo.CurrentCulture, CFormatoNumerico, pdblValor)
            Else
                ' Dependiendo de cuantos decimales tenga la variable pdecValor, esos mismos tendrá el String resultante
                strRet = pdblValor.ToString
            End If
        ElseIf pbolSinNulos Then
            strRet = String.Empty
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Método de conversión de Double? a String
    ''' </summary>
    ''' <param name="pdblValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function DecimalNullableToString(ByVal pdblValor As Double?) As String
        Return DoubleNullableToString(pdblValor, False, True)
    End Function

    ''' <summary>
    ''' Método de conversión de Double? a String
    ''' </summary>
    ''' <param name="pdblValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function DoubleNullableToString(ByVal pdblValor As Double?, ByVal pbolSinNulos As Boolean) As String
        Return DoubleNullableToString(pdblValor, pbolSinNulos, True)
    End Function

    ''' <summary>
    ''' Método de conversión de DateTime? a String. La fecha se devuelve en formato dd/MM/yyyy
    ''' </summary>
    ''' <param name="pdatValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function DateTimeNullableToString(ByVal pdatValor As DateTime?, ByVal pbolSinNulos As Boolean, ByVal pbolSoloFecha As Boolean) As String
        Dim strRet As String = Nothing

        If pdatValor.HasValue Then
            If pbolSoloFecha Then
                ' The short date pattern comes from the current culture, so the output is
                ' dd/MM/yyyy only under cultures that use that pattern.
                strRet = pdatValor.Value.ToShortDateString
            Else
                ' The full form includes the time of day, formatted by the current culture.
                strRet = pdatValor.ToString
            End If
        ElseIf pbolSinNulos Then
            strRet = String.Empty
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Método de conversión de DateTime? a String. La fecha se devuelve en formato dd/MM/yyyy
    ''' </summary>
    ''' <param name="pdatValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function DateTimeNullableToString(ByVal pdatValor As DateTime?) As String
        Return DateTimeNullableToString(pdatValor, False, True)
    End Function

    ''' <summary>
    ''' Método de conversión de DateTime? a String. La fecha se devuelve en formato dd/MM/yyyy
    ''' </summary>
    ''' <param name="pdatValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function DateTimeNullableToString(ByVal pdatValor As DateTime?, ByVal pbolSinNulos As Boolean) As String
        Return DateTimeNullableToString(pdatValor, pbolSinNulos, True)
    End Function

    ''' <summary>
    ''' Método de conversión de Boolean a String(True/False)
    ''' </summary>
    ''' <param name="pbolValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function BooleanToString(ByVal pbolValor As Boolean) As String
        Return BooleanToString(pbolValor, ETipoBoleano.TrueFalse)
    End Function

    ''' <summary>
    ''' Método de conversión de Boolean a String
    ''' </summary>
    ''' <param name="pbolValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function BooleanToString(ByVal pbolValor As Boolean, ByVal penuTipo As ETipoBoleano) As String
        Dim strRet As String = Nothing

        If pbolValor Then
            ' A penuTipo value not handled by either Select returns Nothing.
            Select Case penuTipo
                Case ETipoBoleano.TrueFalse
                    strRet = "True"
                Case ETipoBoleano.VerdaderoFalso
                    strRet = "Verdadero"
                Case ETipoBoleano.SiNo
                    strRet = "Sí"
            End Select
        Else
            Select Case penuTipo
                Case ETipoBoleano.TrueFalse
                    strRet = "False"
                Case ETipoBoleano.VerdaderoFalso
                    strRet = "Falso"
                Case ETipoBoleano.SiNo
                    strRet = "No"
            End Select
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Método de conversión de Object a String
    ''' </summary>
    ''' <param name="pobjValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function ObjectToString(ByVal pobjValor As Object, ByVal pbolSinNulos As Boolean) As String
        Dim strRet As String = Nothing

        If pobjValor IsNot Nothing Then
            ' DBNull.Value is not Nothing, and its ToString returns String.Empty. So a database
            ' null gives "" even when pbolSinNulos is False.
            strRet = pobjValor.ToString
        ElseIf pbolSinNulos Then
            strRet = String.Empty
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Método de conversión de Object a String
    ''' </summary>
    ''' <param name="pobjValor">Valor a convertir</param>
    ''' <returns>String parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function ObjectToString(ByVal pobjValor As Object) As String
        Return ObjectToString(pobjValor, False)
    End Function

    ''' <summary>
    ''' Método de conversión de Object a Int
    ''' </summary>
    ''' <param name="pobjValor">Valor a convertir</param>
    ''' <returns>Int parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function ObjectToInt(ByVal pobjValor As Object) As Integer
        Dim intRet As Integer = 0
        Dim intValor As Integer
        If pobjValor IsNot Nothing Then
            ' The text must be an integer, so a boxed Double 12.5 or the string "12.0" returns 0.
            If Integer.TryParse(pobjValor.ToString.Trim(), intValor) Then intRet = intValor
        End If

        Return intRet
    End Function

    ''' <summary>
    ''' Método de conversión de Object a Decimal
    ''' </summary>
    ''' <param name="pobjValor">Valor a convertir</param>
    ''' <returns>Decimal parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function ObjectToDecimal(ByVal pobjValor As Object) As Decimal
        Dim dcRet As Decimal = 0
        Dim dcValor As Decimal
        If pobjValor IsNot Nothing Then
            If Decimal.TryParse(pobjValor.ToString.Trim(), dcValor) Then dcRet = dcValor
        End If

        Return dcRet
    End Function

    ''' <summary>
    ''' Método de conversión de Object a Boolean
    ''' </summary>
    ''' <param name="pobjValor">Valor a convertir</param>
    ''' <returns>Boolean parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function ObjectToBoolean(ByVal pobjValor As Object) As Boolean
        Dim rtnValor As Boolean = False

        If pobjValor IsNot Nothing Then
            ' A boxed Boolean True becomes "True", and an Integer 1 becomes "1". Both give True.
            rtnValor = StringToBoolean(pobjValor.ToString)
        End If

        Return rtnValor
    End Function

    ''' <summary>
    ''' Método de conversión de Int a Boolean
    ''' </summary>
    ''' <param name="pintValor">Valor a convertir</param>
    ''' <returns>Boolean parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function IntToBoolean(ByVal pintValor As Integer) As Boolean
        Dim bolRet As Boolean = False
        ' Only 1 maps to True. Every other value, 2 and -1 included, gives False.
        Select Case pintValor
            Case 1
                bolRet = True
            Case 0
                bolRet = False
        End Select
        Return bolRet
    End Function

    ''' <summary>
    ''' Método de conversión de Int? a Int
    ''' </summary>
    ''' <param name="pintValor">Valor a convertir</param>
    ''' <returns>Int parseado. Devuelve 0 si es nulo</returns>
    ''' <remarks></remarks>
    Public Shared Function IntNullableToInt(ByVal pintValor As Integer?) As Integer
        Dim intRet As Integer = 0
        ' Nothing maps to 0, the same value as a real zero.
        If pintValor IsNot Nothing Then intRet = pintValor.Value

        Return intRet
    End Function

    ''' <summary>
    ''' Método de conversión de DateTime? a DateTime
    ''' </summary>
    ''' <param name="pdatValor">Valor a convertir</param>
    ''' <returns>DateTime parseado</returns>
    ''' <remarks></remarks>
    Public Shared Function DateTimeNullableToDateTime(ByVal pdatValor As DateTime?) As DateTime
        ' Nothing maps to Date.MinValue, matching what StringToDateTime returns for unparseable
        ' text.
        Dim datRet As DateTime = Date.MinValue

        If pdatValor IsNot Nothing Then datRet = pdatValor.Value

        Return datRet
    End Function
#End Region

#Region "Métodos que no son de negocio por lo tanto pueden ser estáticos."
    ''' <summary>
    ''' Método que convierte un stream en string, para que podamos almacenarlo.
    ''' </summary>
    ''' <param name="pobjStream">Stream a convertir</param>
    ''' <returns>Contenido del stream como texto</returns>
    ''' <remarks></remarks>
    Public Shared Function StreamToString(ByVal pobjStream As System.IO.Stream) As String
        Dim strRet As String = Nothing
        Try
            If pobjStream IsNot Nothing Then
                ' Disposing the StreamReader also closes the stream it wraps, so the caller's
                ' stream cannot be used afterwards. Reading starts at the stream's current
                ' position, not at its start.
                Using objRead As StreamReader = New StreamReader(pobjStream)
                    strRet = objRead.ReadToEnd
                End Using
            End If
        Catch ex As Exception
            Throw
        End Try

        Return strRet
    End Function

    ''' <summary>
    ''' Método que convierte un MemoryStream en un array de bytes.
    ''' </summary>
    ''' <param name="pobjMemoryStream">Stream a convertir</param>
    ''' <returns>Array de bytes con el contenido del stream</returns>
    ''' <remarks></remarks>
    Public Shared Function MemoryStreamToByteArray(ByVal pobjMemoryStream As MemoryStream) As Byte()
        Dim bytRet As Byte() = Nothing

        Try
            If pobjMemoryStream IsNot Nothing Then
                ' ToArray copies the whole buffer whatever the current Position is, and it still
                ' works on a closed MemoryStream.
                bytRet = pobjMemoryStream.ToArray
            End If
        Catch ex As Exception
            Throw
        End Try

        Return bytRet
    End Function

    ''' <summary>
    ''' Método que convierte una lista de objetos en un DataTable
    ''' </summary>
    ''' <param name="pcolLista">Lista de valores</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Shared Function ListToDataTable(Of T)(ByVal pcolLista As IList(Of T)) As DataTable
        Dim dstRet As New DataTable

        ' Obtenemos las propiedades del objeto que vamos a transformar
        If GetType(T).IsValueType OrElse GetType(T).Equals(GetType(String)) Then
            ' Primero transformaríamos los datos del IList en el que hemos línea a línea
            Dim dtcColumna As New DataColumn("Value")
            dstRet.Columns.Add(dtcColumna)

            ' A null list still returns a table with its columns and no rows.
            If pcolLista IsNot Nothing Then
                For Each elementoLista In pcolLista
                    Dim dtrFila As DataRow = dstRet.NewRow()
                    dtrFila(0) = elementoLista
                    dstRet.Rows.Add(dtrFila)
                Next
            End If
        Else
            Dim pdscProperties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(T))

            '  Nos creamos las columnas en el DataTable el tamaño es menor que 1 cuando es un type object
            ' o una propiedad que está declarada sin tipo, se trata de variables dinámicas
            For Each pdsPropiedad As PropertyDescriptor In pdscProperties
                ' Obtenemos el tipo que declara el objeto. Si es un tipo Nullable
                ' usamos su tipo subyacente como tipo de la columna
                dstRet.Columns.Add(pdsPropiedad.Name, If(Nullable.GetUnderlyingType(pdsPropiedad.PropertyType), pdsPropiedad.PropertyType))
            Next

            ' Primero transformaríamos los datos del IList en el que hemos línea a línea
            If pcolLista IsNot Nothing Then
                For Each elementoLista In pcolLista
                    ' Creamos una nueva fila para el data table
                    Dim dtrFila As DataRow = dstRet.NewRow()

                    ' Miramos el tipo de objeto que es el elemento de la lista
                    For Each pdsPropiedad As PropertyDescriptor In pdscProperties
                        ' Convertimos el objeto y lo metemos en el data table, para ello primero necsitamos 
                        ' Recuperar de la lista el propertie que hemos definido en la cabecera
                        Try
                            ' A property that returns Nothing is stored as DBNull, since typed
                            ' columns reject Nothing. A getter that throws also yields DBNull for
                            ' that cell only; the row is still added.
                            dtrFila(pdsPropiedad.Name) = If(pdsPropiedad.GetValue(elementoLista), DBNull.Value)
                        Catch objException As Exception
                            ' En el caso de que no se pueda obtener esta propiedad del objeto
                            ' ponemos DBNull a la fila
                            dtrFila(pdsPropiedad.Name) = DBNull.Value
                        End Try
                    Next

                    ' Añadimos la fila al data table
                    dstRet.Rows.Add(dtrFila)
                Next
            End If
        End If

        Return dstRet
    End Function

    ''' <summary>
    ''' Método que convierte una lista de objetos en un DataView
    ''' </summary>
    ''' <param name="pcolLista">Lista de valores</param>
    ''' <returns>DataView</returns>
    ''' <remarks></remarks>
    Public Shared Function ListToDataView(Of T)(ByVal pcolLista As IList(Of T)) As DataView
        Dim dtvResultado As DataView = Nothing
        ' Transformamos la lista a DataTable y obtenemos su DefaultView que es un dataview
        Dim dstTabla As DataTable = ConversorHelper.ListToDataTable(Of T)(pcolLista)
        ' A null or empty list returns Nothing rather than an empty view, so callers must check
        ' for Nothing.
        If dstTabla IsNot Nothing AndAlso dstTabla.Rows.Count > 0 Then
            dtvResultado = dstTabla.DefaultView
        End If

        Return dtvResultado
    End Function

    ''' <summary>
    ''' Método que convierte un vector de enteros en un string
    ''' </summary>
    ''' <param name="pcolInt">Lista de enteros</param>
    ''' <returns>String con los enteros separados por coma</returns>
    ''' <remarks></remarks>
    Public Shared Function ListIntToString(ByVal pcolInt As List(Of Integer)) As String
        Dim strRet As String = Nothing
        Dim intCont As Integer
        Try
            ' A null or empty list returns Nothing, not String.Empty.
            If pcolInt IsNot Nothing AndAlso pcolInt.Count > 0 Then
                If pcolInt.Count = 1 Then
                    strRet = pcolInt(0).ToString
                Else
                    Dim builEnteros As New System.Text.StringBuilder(pcolInt(0).ToString)
                    ' Tenemos por lo menos dos enteros
                    For intCont = 1 To pcolInt.Count - 1
                        ' Items are joined with a bare comma: [4, 7, 8] gives "4,7,8", the form
                        ' StringToListInt expects.
                        builEnteros.Append("," & pcolInt(intCont).ToString)
                    Next
                    strRet = builEnteros.ToString
                End If
            End If
        Catch ex As Exception
            Throw
        End Try

        Return strRet
    End Function

    ''' <summary>
    ''' Método que convierte un string de enteros separados por comas en un vector de enteros
    ''' </summary>
    ''' <param name="pstrListaInt">String formado por caracteres numéricos enteros separados por comas.
    ''' Ejemplo: "4,7,8,9"</param>
    ''' <returns>Lista de enteros</returns>
    ''' <remarks></remarks>
    Public Shared Function StringToListInt(ByVal pstrListaInt As String) As List(Of Integer)
        Dim strListaInt As String()
        Dim colEnteros As List(Of Integer) = Nothing
        Dim strItem As String

        Try
            ' A single number such as "4", as ListIntToString writes a one-item list, gives [4].
            If Not String.IsNullOrEmpty(pstrListaInt) Then
                strListaInt = pstrListaInt.Split(","c)
                colEnteros = New List(Of Integer)
                For Each strItem In strListaInt
                    ' Integer.Parse throws FormatException on an empty item, so "4,,7" or a
                    ' trailing comma fails. Spaces around items are accepted, so "4, 7" gives [4,
                    ' 7].
                    colEnteros.Add(Integer.Parse(strItem))
                Next
            End If
        Catch ex As Exception
            Throw
        End Try

        Return colEnteros
    End Function

    ''' <summary>
    ''' Método que convierte un Objeto en un dataview
    ''' </summary>
    ''' <param name="pobjOrigenDatos">Origen de datos (DataView, DataTable o DataSet)</param>
    ''' <returns>Dataview a partir del valor que poseía el Object</returns>
    ''' <remarks></remarks>
    Public Shared Function ObjectToDataView(ByVal pobjOrigenDatos As Object) As DataView
        Dim objDataView As DataView = Nothing

        If pobjOrigenDatos IsNot Nothing Then
            Try
                ' A typed table or data set, derived from DataTable or DataSet, matches its base
                ' class. Every exception in these checks is swallowed, so the method returns
                ' Nothing for it.
                If TypeOf pobjOrigenDatos Is DataView Then
                    objDataView = CType(pobjOrigenDatos, DataView)
                ElseIf TypeOf pobjOrigenDatos Is DataTable Then
                    objDataView = CType(pobjOrigenDatos, DataTable).DefaultView
                ElseIf TypeOf pobjOrigenDatos Is DataSet Then
                    ' Nos llevamos la primera tabla del dataset, si es que hay tabla
                    objDataView = CType(pobjOrigenDatos, DataSet).Tables(0).DefaultView
                ElseIf pobjOrigenDatos.GetType.GetGenericTypeDefinition.Equals(GetType(List(Of ))) Then

                End If
            Catch ex As Exception

            End Try
        End If

        Return objDataView
    End Function
#End Region

#Region "Métodos que validan"
    ''' <summary>
    ''' Método que valida si un string representa un número
    ''' </summary>
    ''' <param name="pstrValor">Valor a validar</param>
    ''' <returns>Es o no es numérico </returns>
    ''' <remarks></remarks>
    Public Shared Function IsNumeric(ByVal pstrValor As String) As Boolean
        Dim bolRet As Boolean = False

        Try
            If Not String.IsNullOrEmpty(pstrValor) Then
                ' Admite números negativos y positivos. También con 0 delante. También admite nº reales sin 0 delante
                Dim regCadena As New Regex("^[-+]?[0-9]*\.?[0-9]+$")
                ' This accepts an optional sign, optional digits, at most one dot and at least one
                ' final digit. "-5", "+.5", "007" and "3.14" match; "5.", "1,5" and "1e3" do not.
                ' The dot is the only decimal separator, whatever the culture.
                bolRet = regCadena.IsMatch(pstrValor.Trim)
            End If

        Catch ex As Exception
            Throw
        End Try

        Return bolRet
    End Function

    ''' <summary>
    ''' Método que valida si un objeto representa un número
    ''' </summary>
    ''' <param name="pobjValor">Valor a validar</param>
    ''' <returns>Es o no es numérico </returns>
    ''' <remarks></remarks>
    Public Shared Function IsNumeric(ByVal pobjValor As Object) As Boolean
        Dim bolRet As Boolean = False

        Try
            If pobjValor IsNot Nothing Then
                Dim dblValor As Double
                ' NumberStyles.Any with invariant info accepts forms the string overload's regex
                ' rejects, such as "1,000", "1e3" and "(5)". A boxed Boolean becomes "True" and
                ' gives False here, while IsNumeric2 returns True for it.
                bolRet = Double.TryParse(Convert.ToString(pobjValor, CultureInfo.InvariantCulture), NumberStyles.Any, NumberFormatInfo.InvariantInfo, dblValor)
            End If
        Catch ex As Exception
            Throw
        End Try

        Return bolRet
    End Function

    ''' <summary>
    ''' Método que valida si un objeto representa un número
    ''' </summary>
    ''' <param name="pobjValor">Valor a validar</param>
    ''' <returns>Es o no es numérico </returns>
    ''' <remarks></remarks>
    Public Shared Function IsNumeric2(ByVal pobjValor As Object) As Boolean
        If pobjValor Is Nothing OrElse TypeOf pobjValor Is DateTime Then
            Return False
        End If

        ' These types count as numeric without any parsing, Boolean included. Byte, unsigned
        ' integers and other types not listed fall through to the current-culture parse below.
        If TypeOf pobjValor Is Int16 OrElse TypeOf pobjValor Is Int32 OrElse TypeOf pobjValor Is Int64 OrElse TypeOf pobjValor Is [Decimal] OrElse TypeOf pobjValor Is [Single] OrElse TypeOf pobjValor Is [Double] OrElse TypeOf pobjValor Is [Boolean] Then
            Return True
        End If

        Try
            If TypeOf pobjValor Is String Then
                ' Parsing follows the current culture, so "1,5" is accepted under a culture that
                ' uses a comma as the decimal separator. Any parse exception is swallowed and the
                ' method returns False.
                Double.Parse(TryCast(pobjValor, String), CultureInfo.CurrentCulture)
            Else
                Double.Parse(pobjValor.ToString(), CultureInfo.CurrentCulture)
            End If

            Return True
        Catch ex As Exception

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Método que valida si un string representa una fecha
    ''' </summary>
    ''' <param name="pstrValor">Valor a validar</param>
    ''' <returns>Es o no es una fecha </returns>
    ''' <remarks></remarks>
    Public Shared Function IsDateTime(ByVal pstrValor As String) As Boolean
        Dim bolRet As Boolean = False

        Try
            If Not String.IsNullOrEmpty(pstrValor) Then
                ' dd/MM/yyyy
                Dim strFormatoFecha As String = "^(0[1-9]|[12][0-9]|3[01])[- /.](0[1-9]|1[012])[- /.](19|20)\d\d$"
                Dim regCadena As New Regex(strFormatoFecha)
                ' The pattern is anchored, so a date inside longer text, e.g. "ref 31/12/2020 x",
                ' gives False. Day and month are checked only by range, so
                ' "31/02/2020" also gives True. Years must fall between 1900 and 2099, and each
                ' separator may be any of "-", " ", "/" or ".", independently.
                bolRet = regCadena.IsMatch(pstrValor.Trim)
            End If

        Catch ex As Exception
            Throw
        End Try

        Return bolRet
    End Function

    ''' <summary>
    ''' Método que valida si un objeto representa una fecha
    ''' </summary>
    ''' <param name="pobjValor">Valor a validar</param>
    ''' <returns>Es o no es una fecha </returns>
    ''' <remarks></remarks>
    Public Shared Function IsDateTime(ByVal pobjValor As Object) As Boolean
        Dim bolRet As Boolean = False

        Try
            If pobjValor IsNot Nothing Then
                Dim datValor As DateTime
                ' Parsing uses the invariant culture, whose short date is month first:
                ' "12/31/2020" gives True but "31/12/2020" gives False. A boxed DateTime is turned
                ' into invariant text and parsed back, so it gives True.
                bolRet = DateTime.TryParse(Convert.ToString(pobjValor, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.None, datValor)
            End If
        Catch ex As Exception
            Throw
        End Try

        Return bolRet
    End Function

    ''' <summary>
    ''' Método que valida si un objeto representa una fecha
    ''' </summary>
    ''' <param name="pobjValor">Valor a validar</param>
    ''' <returns>Es o no es una fecha </returns>
    ''' <remarks></remarks>
    Public Shared Function IsDateTime2(ByVal pobjValor As Object) As Boolean
        If pobjValor Is Nothing OrElse TypeOf pobjValor Is Int16 OrElse TypeOf pobjValor Is Int32 OrElse TypeOf pobjValor Is Int64 OrElse TypeOf pobjValor Is [Decimal] OrElse TypeOf pobjValor Is [Single] OrElse TypeOf pobjValor Is [Double] OrElse TypeOf pobjValor Is [Boolean] Then
            Return False
        End If
        If TypeOf pobjValor Is DateTime Then
            Return True
        End If

        Try
            If TypeOf pobjValor Is String Then
                DateTime.Parse(TryCast(pobjValor, String), CultureInfo.CurrentCulture)
            Else
                DateTime.Parse(pobjValor.ToString(), CultureInfo.CurrentCulture)
            End If

            Return True
        Catch ex As Exception
        End Try

        Return False
    End Function
#End Region
End Class
