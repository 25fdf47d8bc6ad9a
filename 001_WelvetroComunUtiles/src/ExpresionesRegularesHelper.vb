Option Strict On
Option Explicit On

Imports System.Text.RegularExpressions

' +----------------------------------------------------------------------------------------------+
' |  DESCRIPCIÓN DE ESTA CLASE                                                                   |
' |  Esta clase se utiliza para gestionar todas las comprobaciones referentes a cadenas de       |
' |  carácteres utilizando expresiones regulares.                                                |
' +----------------------------------------------------------------------------------------------+
''' <summary>
''' Only shared members; the private constructor keeps callers from creating instances. Every
''' validator returns False for Nothing or an empty string, except SoloLetrasNumeros, which returns
''' True.
''' </summary>
Public NotInheritable Class ExpresionesRegularesHelper

#Region "CONSTRUCTORES"
    Private Sub New()
    End Sub
#End Region

#Region "METODOS PUBLICOS"

    ''' *****************************************************************************
    ''' <summary>Comprueba si un email cumple el formato correcto.</summary>
    ''' <param name="pstrEmail">Identidad del correo electrónico.</param>
    ''' <returns>Un true si el formato es correcto.</returns>
    ''' *****************************************************************************
    Public Shared Function ValidarEmail(ByVal pstrEmail As String) As Boolean
        Dim bolValida As Boolean = False

        If Not String.IsNullOrEmpty(pstrEmail) Then
            Dim objRegEx As Regex = New Regex("^[A-Za-z0-9._%+-]+@[A-Za-z0-9.-]+\.[A-Za-z]{2,}$")
            bolValida = objRegEx.IsMatch(pstrEmail)
        End If

        Return bolValida
    End Function

    ''' *****************************************************************************
    ''' <summary>Comprueba si un telefono cumple el formato correcto.</summary>
    ''' <param name="pstrTelefono">Numero de telefono.</param>
    ''' <returns>Un true si el formato es correcto.</returns>
    ''' *****************************************************************************
    Public Shared Function ValidarTelefono(ByVal pstrTelefono As String) As Boolean
        Dim bolValida As Boolean = False

        If Not String.IsNullOrEmpty(pstrTelefono) Then
            ' From 3 to 15 characters, each a digit, hyphen or parenthesis. Spaces and "+" make
            ' the number invalid. "(91)555-1234" has 12 characters and passes.
            Dim objRegEx As Regex = New Regex("^[0-9\-()]{3,15}$")
            bolValida = objRegEx.IsMatch(pstrTelefono)
        End If

        Return bolValida
    End Function

    ''' *****************************************************************************
    ''' <summary>Comprueba si un codigo postal es correcto.</summary>
    ''' <param name="pstrCodigoPostal">Codigo postal.</param>
    ''' <returns>Un true si es válido.</returns>
    ''' *****************************************************************************
    Public Shared Function ValidarCodigoPostal(ByVal pstrCodigoPostal As String) As Boolean
        Dim bolValida As Boolean = False

        If Not String.IsNullOrEmpty(pstrCodigoPostal) Then
            ' Exactly five digits, such as "28001".
            Dim objRegEx As Regex = New Regex("^[0-9]{5,5}$")
            bolValida = objRegEx.IsMatch(pstrCodigoPostal)
        End If

        Return bolValida
    End Function

    ''' *****************************************************************************
    ''' <summary>Comprueba si un campo tiene una longitud válida.</summary>
    ''' <param name="pstrTexto">Campo a validar.</param>
    ''' <param name="pintLongitud">Longitud que tendrá el campo.</param>
    ''' <returns>Un true si es válido.</returns>
    ''' *****************************************************************************
    Public Shared Function ValidarLongitudTexto(ByVal pstrTexto As String, ByVal pintLongitud As Integer) As Boolean
        Dim bolValida As Boolean = False

        If Not String.IsNullOrEmpty(pstrTexto) Then
            ' [\S\s] matches any character including line breaks, so only the length is checked.
            ' Empty text returns False before this point, even though the pattern allows zero
            ' characters. Because $ also matches before a final newline, a text of pintLongitud
            ' characters followed by one "\n" passes.
            Dim objRegEx As Regex = New Regex("^([\S\s]{0," + pintLongitud.ToString(Globalization.CultureInfo.InvariantCulture) + "})$")
            bolValida = objRegEx.IsMatch(pstrTexto)
        End If

        Return bolValida
    End Function

    ''' *****************************************************************************
    ''' <summary>Comprueba si una fecha es correcta.</summary>
    ''' <param name="pstrFecha">Fecha a validar.</param>
    ''' <returns>Un true si es válida.</returns>
    ''' *****************************************************************************
    Public Shared Function ValidarFecha(ByVal pstrFecha As String) As Boolean
        Dim bolValida As Boolean = False

        If Not String.IsNullOrEmpty(pstrFecha) Then
            ' The whole text must be dd/MM/yyyy and a real date, so "99/99/9999" and "on
            ' 01/02/2020" both fail.
            Dim objRegEx As Regex = New Regex("^[0-9]{2}/[0-9]{2}/[0-9]{4}$")
            bolValida = objRegEx.IsMatch(pstrFecha) AndAlso Date.TryParseExact(pstrFecha, "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Nothing)
        End If

        Return bolValida
    End Function

    ''' *****************************************************************************
    ''' <summary>Normaliza un NIF.</summary>
    ''' <param name="pstrNif">Cadena a normalizar.</param>
    ''' <returns>La cadena normalizada.</returns>
    ''' *****************************************************************************
    Public Shared Function NormalizarNif(ByVal pstrNif As String) As String
        If Not String.IsNullOrEmpty(pstrNif) Then

            ' The prefix test is case-sensitive and runs before ToUpper, so a lowercase "x" prefix
            ' gets zero padding like any other NIF.
            If pstrNif.Substring(0, 1) = "X" OrElse pstrNif.Substring(0, 1) = "Y" OrElse pstrNif.Substring(0, 1) = "Z" Then
                Return pstrNif.ToUpper(Globalization.CultureInfo.CurrentCulture).Trim()
            Else
                Dim i As Integer
                i = pstrNif.Length
                ' Zeros are prepended until the length is 9, so "1234567A" becomes "01234567A".
                ' Text of 9 or more characters is left unchanged. Trim runs after the padding, so
                ' surrounding spaces count toward the length.
                While i <= 8
                    pstrNif = "0" & pstrNif
                    i += 1
                End While
                Return pstrNif.ToUpper(Globalization.CultureInfo.CurrentCulture).Trim()
            End If
        End If
        Return String.Empty
    End Function

    ''' *****************************************************************************
    ''' <summary>Valida un Nif (Personas físicas con DNI, emitido por menores de 14 años, extranjeros
    ''' y transeúntes.)</summary>
    ''' <param name="pstrNif">NIF a validar.</param>
    ''' <returns>True o False</returns>
    ''' *****************************************************************************
    Public Shared Function ValidarNif(ByVal pstrNif As String) As Boolean
        Dim bolValido As Boolean = False

        ' Comprobar que el NIF tiene más de cero caracteres
        If Not String.IsNullOrEmpty(pstrNif) Then

            ' Comprobar que el NIF tiene nueve caracteres o diez
            If pstrNif.Length < 9 OrElse pstrNif.Length > 10 Then
                ' A wrong length throws instead of returning False, so callers must handle the
                ' exception.
                Throw New Exception("El NIF debe tener 9 ó 10 caracteres.")
            End If

            bolValido = ComprobarNif(pstrNif)
        End If

        Return bolValido
    End Function

    ''' ****************************************************************************************************
    ''' <summary>Comprueba si el CIF es válido o no.</summary>
    ''' <param name="pstrCif">Cadena de caracteres que representa un CIF a comprobar.</param>
    ''' <returns>Un parámetro de tipo Boolean.</returns>
    ''' ****************************************************************************************************
    Public Shared Function ValidarCif(ByVal pstrCif As String) As Boolean
        Dim par As Integer
        Dim strDigitoControl As String = String.Empty
        Dim intSuma As Integer = 0
        Dim ex As Exception
        Dim arDosPorUno() As Integer = {0, 2, 4, 6, 8, 1, 3, 5, 7, 9}

        ValidarCif = False
        Try
            If Not String.IsNullOrEmpty(pstrCif) Then
                ' The last character is the control character. The characters at indices 1 to 7
                ' must be digits, and the first character is not checked. Indices 1, 3, 5 and 7 go
                ' through arDosPorUno, which maps a digit to the digit sum of its double (7 gives
                ' 14, so 5). Indices 2, 4 and 6 are added as they are. Short input or a non-digit
                ' throws and is caught below, giving False.
                strDigitoControl = pstrCif.Substring(pstrCif.Length - 1, 1)

                'Proceso Cálculo Dígito de Control
                'Recorrer dígitos impares (irían del 2º al 6º)
                For par = 2 To 6 Step 2
                    'Multiplica por 2 el dígito impar y suma sus cifras
                    intSuma = intSuma + arDosPorUno(Convert.ToInt16(pstrCif.Substring(par - 1, 1), Globalization.CultureInfo.CurrentCulture))
                    'Sumar el dígito par
                    intSuma = intSuma + Convert.ToInt16(pstrCif.Substring(par, 1), Globalization.CultureInfo.CurrentCulture)
                Next

                'Sumar el último dígito impar (7º)
                intSuma = intSuma + arDosPorUno(Convert.ToInt16(pstrCif.Substring(7, 1), Globalization.CultureInfo.CurrentCulture))

                'Halla el dígito de control
                intSuma = 10 - (intSuma Mod 10)
                ' The control value is 10 - (sum Mod 10), so a sum of 23 expects "7" or its letter
                ' "G". A sum ending in 0 gives 10, which accepts "J" or "0". Letters run "JABCDEFGHI"
                ' for the values 0 to 9.
                If intSuma = 10 Then
                    If strDigitoControl = "J" OrElse strDigitoControl = "0" Then
                        ValidarCif = True
                    End If
                ElseIf strDigitoControl = intSuma.ToString(Globalization.CultureInfo.InvariantCulture) OrElse strDigitoControl = "JABCDEFGHI".Substring(intSuma, 1) Then
                    ValidarCif = True
                End If

            End If

        Catch ex
            ValidarCif = False
        End Try
    End Function

    ''' *****************************************************************************
    ''' <summary>Comprueba que la cadena contenga unicamente números y letras.</summary>
    ''' <param name="pstrValor">Cadena a validar.</param>
    ''' <returns>True o False</returns>
    ''' *****************************************************************************
    Public Shared Function SoloLetrasNumeros(ByVal pstrValor As String) As Boolean
        Dim bolValido As Boolean = True
        Dim chrCaracter As Char

        If Not String.IsNullOrEmpty(pstrValor) Then
            For i As Integer = 0 To pstrValor.Length - 1
                chrCaracter = Convert.ToChar(pstrValor.Substring(i, 1), Globalization.CultureInfo.CurrentCulture)
                ' Char.IsNumber and Char.IsLetter accept any Unicode letter or numeric character,
                ' so "ñ" and "²" pass.
                If Not (Char.IsNumber(chrCaracter) OrElse Char.IsLetter(chrCaracter)) Then
                    bolValido = False
                    Exit For
                End If
            Next
        End If

        Return bolValido
    End Function

#End Region

#Region "METODOS PRIVADOS"

    ''' *****************************************************************************
    ''' <summary>Comprueba que la cadena sea un NIF correcto.</summary>
    ''' <param name="pstrNif">Nif a validar. </param>
    ''' <returns>True o False.</returns>
    ''' *****************************************************************************
    Private Shared Function ComprobarNif(ByVal pstrNif As String) As Boolean
        Dim oRegexNumero As Regex
        Dim bolResultado As Boolean = False

        oRegexNumero = New Regex("[0-9]{8}[A-Za-z]")

        ' Uppercasing first lets a lowercase "x" prefix be removed. "X" is removed; "Y" and "Z"
        ' stand for the digits 1 and 2.
        pstrNif = pstrNif.ToUpper(Globalization.CultureInfo.CurrentCulture)

        If (pstrNif.Substring(0, 1) = "X") Then
            pstrNif = pstrNif.Substring(1)
        ElseIf (pstrNif.Substring(0, 1) = "Y" OrElse pstrNif.Substring(0, 1) = "Z") Then
            pstrNif = If(pstrNif.Substring(0, 1) = "Y", "1", "2") & pstrNif.Substring(1)
        End If

        ' Once the prefix is removed, an 8-character value gets a leading zero, so "X1234567L"
        ' becomes "01234567L".
        If (pstrNif.Length = 8) Then
            pstrNif = "0" & pstrNif
        End If

        ' The pattern is not anchored. The number is always taken from the first eight characters
        ' and the letter from the last one. The expected letter is the table entry at number Mod
        ' 23: 12345678 Mod 23 = 14, so it is the entry at index 14.
        If (oRegexNumero.Match(pstrNif).Success) Then
            bolResultado = ("TRWAGMYFPDXBNJZSQVHLCKE".Chars(CInt(Long.Parse(pstrNif.Substring(0, 8), Globalization.CultureInfo.CurrentCulture)) Mod 23).ToString() = pstrNif.Substring(pstrNif.Length - 1).ToUpper(Globalization.CultureInfo.CurrentCulture))
        End If

        Return bolResultado
    End Function

#End Region

End Class
