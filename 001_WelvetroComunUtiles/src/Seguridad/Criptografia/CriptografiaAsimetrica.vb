Imports System.Security.Cryptography
Imports System.Text

Namespace Seguridad.Criptografia

    ''' <summary>
    ''' Clase de criptografia binaria asimetrica
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class CriptografiaASimetrica

#Region "Variables"


        ''' <summary>
        ''' Algoritmo asimetrico a utilizar
        ''' </summary>
        ''' <remarks></remarks>
        Private menmAlgoritmo As EAlgoritmoAsimetrico
        ''' <summary>
        ''' Algoritmo Hash a usar
        ''' </summary>
        ''' <remarks></remarks>
        Private menmAlgHash As EAlgoritmoHash
        ''' <summary>
        ''' Parametros RSA
        ''' </summary>
        ''' <remarks></remarks>
        Private mobjParametrosRSA As Parametros(Of RSAParameters)
        ''' <summary>
        ''' Parametros DSA
        ''' </summary>
        ''' <remarks></remarks>
        Private mobjParametrosDSA As Parametros(Of DSAParameters)

#End Region


#Region "Constructor"


        ''' <summary>
        ''' Crea una instancia de la clase de criptografia asimetrica con 
        ''' los algoritmos RSA y MD5 por defecto
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            Me.New(EAlgoritmoAsimetrico.RSA, EAlgoritmoHash.MD5)
        End Sub


        ''' <summary>
        ''' Crea una instancia de la clase de criptografia asimetrica con el 
        ''' algoritmo de encriptacion indicado y el algoritmo Hash por defecto
        ''' </summary>
        ''' <param name="penmAlgoritmo">Algoritmo a usar</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal penmAlgoritmo As EAlgoritmoAsimetrico)
            Me.New(penmAlgoritmo, EAlgoritmoHash.MD5)
        End Sub

        ''' <summary>
        ''' Creaa una instancia de la clase de criptografia asimetrica con el
        ''' algoritmo de encriptacion y hash indicado
        ''' </summary>
        ''' <param name="penmAlgoritmo">Algoritmo de encriptacion a usar</param>
        ''' <param name="penmAlgHash">Algortimo Hash a usar</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal penmAlgoritmo As EAlgoritmoAsimetrico,
                       ByVal penmAlgHash As EAlgoritmoHash)

            menmAlgoritmo = penmAlgoritmo
            menmAlgHash = penmAlgHash

        End Sub

#End Region


#Region "Metodos Publicos"


        ''' <summary>
        ''' Encripta un texto usando el algoritmo asimetrico indicado. 
        ''' Se utiliza la clave privada el cual debe estar en formato XML
        ''' </summary>
        ''' <param name="pstrTexto">Texto a encriptar</param>
        ''' <param name="pstrClavePrivada">Clave privada en formato XML</param>
        ''' <returns>Cadena del texto encriptado en Base64</returns>
        ''' <remarks></remarks>
        Public Function Encriptar(ByVal pstrTexto As String,
                                  ByVal pstrClavePrivada As String) As String


            Dim strTextoEncriptado As String = Nothing
            Dim objCodificacion As UTF8Encoding = Nothing
            Dim arrTextoEnBytes() As Byte = Nothing
            Dim arrEncriptado() As Byte = Nothing

            Try

                If Not String.IsNullOrEmpty(pstrTexto) Then

                    If Not String.IsNullOrEmpty(pstrClavePrivada) Then

                        'Creo la codificacion
                        objCodificacion = New UTF8Encoding()

                        Using objAsimetrico As RSACryptoServiceProvider = Me.CrearAlgoritmoAsimetrico()

                            'Establezco parametros
                            objAsimetrico.FromXmlString(pstrClavePrivada)

                            'Transformo la cadena en array de bytes
                            arrTextoEnBytes = objCodificacion.GetBytes(pstrTexto)

                            'Encripto el texto en array de bytes
                            arrEncriptado = EncriptarEnBloques(objAsimetrico, arrTextoEnBytes)

                            'Paso a cadena el texto encriptado
                            strTextoEncriptado = Convert.ToBase64String(arrEncriptado)

                        End Using

                    Else

                        Throw New CriptografiaASimetricaClaveNulaException

                    End If

                Else

                    Throw New CriptografiaASimetricaCadenaNulaException

                End If


            Catch objEx As CriptografiaAsimetricaException

                Throw

            Catch objEx As CryptographicException

                Throw New CriptografiaAsimetricaEncriptarException(objEx)

            Catch objEx As Exception

                Throw New CriptografiaAsimetricaException(objEx)

            End Try

            Return strTextoEncriptado

        End Function


        ''' <summary>
        ''' Encripta un fichero usando el algoritmo asimetrico indicado. 
        ''' Se utiliza la clave privada el cual debe estar en formato XML
        ''' </summary>
        ''' <param name="pstrFichero">Fichero a encriptar</param>
        ''' <param name="pstrClavePrivada">Clave privada en formato XML</param>
        ''' <returns>Cadena del texto encriptado en Base64</returns>
        ''' <remarks></remarks>
        Public Function EncriptarFichero(ByVal pstrFichero As String,
                                         ByVal pstrClavePrivada As String) As String


            Dim strTextoEncriptado As String = Nothing
            Dim arrFichero() As Byte = Nothing
            Dim arrEncriptado() As Byte = Nothing

            Try

                If Not String.IsNullOrEmpty(pstrFichero) Then

                    If Not String.IsNullOrEmpty(pstrClavePrivada) Then

                        Using objFichero As New System.IO.FileStream(pstrFichero, System.IO.FileMode.Open, System.IO.FileAccess.Read)

                            'Transformo el fichero en un array de bytes
                            arrFichero = Funciones.StreamToArrayBytes(objFichero)

                        End Using

                        Using objRSA As RSACryptoServiceProvider = Me.CrearAlgoritmoAsimetrico()

                            'Establezco los parametros
                            objRSA.FromXmlString(pstrClavePrivada)

                            'Encripto el fichero
                            arrEncriptado = EncriptarEnBloques(objRSA, arrFichero)

                            'Paso a cadena el fichero
                            strTextoEncriptado = Convert.ToBase64String(arrEncriptado)

                        End Using

                    Else

                        Throw New CriptografiaASimetricaClaveNulaException

                    End If

                Else

                    Throw New CriptografiaAsimetricaFicheroInvalidoException

                End If


            Catch objEx As CriptografiaAsimetricaException

                Throw

            Catch objEx As CryptographicException

                Throw New CriptografiaAsimetricaEncriptarException(objEx)

            Catch objEx As System.IO.IOException

                Throw New CriptografiaAsimetricaEncriptarException(objEx)

            Catch objEx As Exception

                Throw New CriptografiaAsimetricaException(objEx)

            End Try

            Return strTextoEncriptado

        End Function


        ''' <summary>
        ''' Encripta un texto usando un algoritmo de reduccion HASH por defecto o
        ''' el indicado en el constructor con la propiedad AlgoritmoHash
        ''' </summary>
        ''' <param name="pstrTexto">Texto a encriptar</param>
        ''' <returns>Cadena de caractares que correspone al hash del texto</returns>
        ''' <remarks></remarks>
        Public Function EncriptarHash(ByVal pstrTexto As String) As String

            Dim objCodificacion As UTF8Encoding = Nothing
            Dim strTextoEncriptado As String = Nothing
            Dim arrEncriptado() As Byte = Nothing

            Try

                If Not String.IsNullOrEmpty(pstrTexto) Then

                    'Creo la codificacion
                    objCodificacion = New UTF8Encoding

                    Using objHash As HashAlgorithm = Me.CrearHash()

                        'Genero hash
                        arrEncriptado = objHash.ComputeHash(objCodificacion.GetBytes(pstrTexto))

                    End Using

                    'Transformo la cadena hash a cadena
                    strTextoEncriptado = Convert.ToBase64String(arrEncriptado)

                Else

                    Throw New CriptografiaASimetricaCadenaNulaException

                End If


            Catch objEx As CriptografiaAsimetricaException

                Throw

            Catch objEx As Exception

                Throw New CriptografiaAsimetricaException(objEx)

            End Try

            Return strTextoEncriptado

        End Function


        ''' <summary>
        ''' Encripta un fichero usando un algoritmo de reduccion HASH por defecto o
        ''' el indicado en el constructor con la propiedad AlgoritmoHash
        ''' </summary>
        ''' <param name="pstrFichero">Fichero a encriptar</param>
        ''' <returns>Cadena de caractares que correspone al hash del texto</returns>
        ''' <remarks></remarks>
        Public Function EncriptarHashFichero(ByVal pstrFichero As String) As String

            Dim strTextoEncriptado As String = Nothing
            Dim arrFichero() As Byte = Nothing
            Dim arrEncriptado() As Byte = Nothing


            Try

                If Not String.IsNullOrEmpty(pstrFichero) AndAlso System.IO.File.Exists(pstrFichero) Then

                    Using fs As New System.IO.FileStream(pstrFichero, System.IO.FileMode.Open, System.IO.FileAccess.Read)

                        Using objHash As HashAlgorithm = Me.CrearHash()

                            'Genero hash
                            arrEncriptado = objHash.ComputeHash(fs)

                        End Using

                    End Using

                    strTextoEncriptado = Convert.ToBase64String(arrEncriptado)

                Else

                    Throw New CriptografiaAsimetricaFicheroInvalidoException

                End If


            Catch objEx As CriptografiaAsimetricaException

                Throw

            Catch objEx As System.IO.IOException

                Throw New CriptografiaAsimetricaEncriptarException(objEx)

            Catch objEx As Exception

                Throw New CriptografiaAsimetricaException(objEx)

            End Try

            Return strTextoEncriptado

        End Function


        ''' <summary>
        ''' Desencripta un texto cifrado con el metodo de encriptacion. 
        ''' Se utiliza la clave publica 
        ''' el cual debe estar en formato XML
        ''' </summary>
        ''' <param name="pstrTexto">Texto a desencriptar</param>
        ''' <param name="pstrClavePublica"></param>
        ''' <returns>Cadena con el texto desencriptado</returns>
        ''' <remarks></remarks>
        Public Function Desencriptar(ByVal pstrTexto As String,
                                     ByVal pstrClavePublica As String) As String

            Dim strTextoDesencriptado As String = Nothing
            Dim objCodificacion As UTF8Encoding = Nothing
            Dim arrTextoEnBytes() As Byte = Nothing
            Dim arrDesencriptado() As Byte = Nothing

            Try

                If Not String.IsNullOrEmpty(pstrTexto) Then

                    If Not String.IsNullOrEmpty(pstrClavePublica) Then

                        'Creo la codificacion
                        objCodificacion = New UTF8Encoding

                        Using objAsimetrico As RSACryptoServiceProvider = Me.CrearAlgoritmoAsimetrico()

                            'Establezco los parametros
                            objAsimetrico.FromXmlString(pstrClavePublica)

                            'Transformo la cadena en bytes
                            arrTextoEnBytes = Convert.FromBase64String(pstrTexto)

                            'Desencripto cadena
                            arrDesencriptado = DesencriptarEnBloques(objAsimetrico, arrTextoEnBytes)

                            'Transformo array a cadena
                            strTextoDesencriptado = objCodificacion.GetString(arrDesencriptado)

                        End Using

                    Else

                        Throw New CriptografiaASimetricaClaveNulaException

                    End If

                Else

                    Throw New CriptografiaASimetricaCadenaNulaException

                End If


            Catch objEx As CriptografiaAsimetricaException

                Throw

            Catch objEx As CryptographicException

                Throw New CriptografiaAsimetricaDesencriptarException(objEx)

            Catch objEx As Exception

                Throw New CriptografiaAsimetricaException(objEx)

            End Try

            Return strTextoDesencriptado

        End Function


        ''' <summary>
        ''' Desencripta un fichero cifrado con el metodo de encriptacion. 
        ''' Se utiliza la clave publica
        ''' el cual debe estar en formato XML
        ''' </summary>
        ''' <param name="pstrFichero">Fichero a desencriptar</param>
        ''' <param name="pstrClavePublica"></param>
        ''' <returns>Cadena con el texto desencriptado</returns>
        ''' <remarks></remarks>
        Public Function DesencriptarFichero(ByVal pstrFichero As String,
                                            ByVal pstrClavePublica As String) As String

            Dim strTextoDesencriptado As String = Nothing
            Dim objCodificacion As UTF8Encoding = Nothing
            Dim arrFichero() As Byte = Nothing
            Dim arrDesencriptado() As Byte = Nothing

            Try

                If Not String.IsNullOrEmpty(pstrFichero) Then

                    If Not String.IsNullOrEmpty(pstrClavePublica) Then

                        'Creo la codificacion
                        objCodificacion = New UTF8Encoding

                        Using objFichero As New System.IO.FileStream(pstrFichero, System.IO.FileMode.Open, System.IO.FileAccess.Read)

                            'Transformo el fichero en un array de bytes
                            arrFichero = Funciones.StreamToArrayBytes(objFichero)

                        End Using

                        Using objAsimetrico As RSACryptoServiceProvider = Me.CrearAlgoritmoAsimetrico()

                            'Establezco claves publicas
                            objAsimetrico.FromXmlString(pstrClavePublica)

                            'Desencripto el fichero
                            arrDesencriptado = DesencriptarEnBloques(objAsimetrico, arrFichero)

                            'Paso de array a cadena
                            strTextoDesencriptado = objCodificacion.GetString(arrDesencriptado)

                        End Using

                    Else

                        Throw New CriptografiaASimetricaClaveNulaException

                    End If

                Else

                    Throw New CriptografiaAsimetricaFicheroInvalidoException

                End If


            Catch objEx As CriptografiaAsimetricaException

                Throw

            Catch objEx As CryptographicException

                Throw New CriptografiaAsimetricaDesencriptarException(objEx)

            Catch objEx As System.IO.IOException

                Throw New CriptografiaAsimetricaDesencriptarException(objEx)

            Catch objEx As Exception

                Throw New CriptografiaAsimetricaException(objEx)

            End Try

            Return strTextoDesencriptado

        End Function


        ''' <summary>
        ''' Firma el texto usando el algoritmo Hash y el asimetrico indicado
        ''' </summary>
        ''' <param name="pstrTexto">Texto a firmar</param>
        ''' <returns>Cadena en Base64 con la firma</returns>
        ''' <remarks></remarks>
        Public Function Firmar(ByVal pstrTexto As String) As String

            Dim objCodificacion As UTF8Encoding = Nothing
            Dim arrTextoEnBytes() As Byte = Nothing
            Dim arrFirma() As Byte = Nothing
            Dim strFirma As String = Nothing

            Try

                If Not String.IsNullOrEmpty(pstrTexto) Then

                    'Creo la codificacion
                    objCodificacion = New UTF8Encoding

                    Using objAsimetrico As AsymmetricAlgorithm = Me.CrearAlgoritmoAsimetricoFirma()

                        'Genero el hash y lo transformo a bytes
                        Using objHash As HashAlgorithm = CrearHash()

                            arrTextoEnBytes = objHash.ComputeHash(objCodificacion.GetBytes(pstrTexto))

                        End Using

                        Select Case menmAlgoritmo

                            Case EAlgoritmoAsimetrico.RSA

                                'Genero los parametros, si no los hay ya en el proceso: una firma anterior
                                'se sigue pudiendo verificar
                                If Parametros(Of RSAParameters).Publicos.Modulus Is Nothing Then Parametros(Of RSAParameters).Generar(objAsimetrico)

                                'Establezco claves
                                DirectCast(objAsimetrico, RSACryptoServiceProvider).ImportParameters(Parametros(Of RSAParameters).Privados)

                                'Establecion clave publica
                                mobjParametrosRSA = Parametros(Of RSAParameters).Instancia()

                                'Realizo la firma de los datos
                                arrFirma = DirectCast(objAsimetrico, RSACryptoServiceProvider).SignData(arrTextoEnBytes,
                                                                                                             CrearHash())


                            Case EAlgoritmoAsimetrico.DSA

                                'Genero los parametros, si no los hay ya en el proceso
                                If Parametros(Of DSAParameters).Publicos.Y Is Nothing Then Parametros(Of DSAParameters).Generar(objAsimetrico)

                                'Establezco las claves
                                DirectCast(objAsimetrico, DSACryptoServiceProvider).ImportParameters(Parametros(Of DSAParameters).Privados)

                                'Establezco clave publica
                                mobjParametrosDSA = Parametros(Of DSAParameters).Instancia()

                                'Realizo la firma de lso datos
                                arrFirma = DirectCast(objAsimetrico, DSACryptoServiceProvider).SignData(arrTextoEnBytes)

                            Case EAlgoritmoAsimetrico.Ninguno

                                Throw New CriptografiaAsimetricaAlgoritmoNuloException

                        End Select

                    End Using

                    'Transformo a cadena
                    strFirma = Convert.ToBase64String(arrFirma)

                Else

                    Throw New CriptografiaASimetricaCadenaNulaException

                End If


            Catch objEx As CriptografiaAsimetricaException

                Throw

            Catch objEx As CryptographicException

                Throw New CriptografiaAsimetricaFirmarException(objEx)

            Catch objEx As Exception

                Throw New CriptografiaAsimetricaException(objEx)

            End Try

            Return strFirma

        End Function


        ''' <summary>
        ''' Verifica la firma y el texto dado usando para ello el texto y firma dado
        ''' </summary>
        ''' <param name="pstrTexto">Texto a verificar</param>
        ''' <param name="pstrFirma">Texto de la firma a verificar</param>
        ''' <returns>Valo boleano si el texto se corresponde con el la firma</returns>
        ''' <remarks></remarks>
        Public Function VerificarFirma(ByVal pstrTexto As String, ByVal pstrFirma As String) As Boolean

            Dim objCodificacion As UTF8Encoding = Nothing
            Dim arrTextoEnBytes() As Byte = Nothing
            Dim arrFirma() As Byte = Nothing
            Dim blnRetorno As Boolean = False


            Try

                If Not String.IsNullOrEmpty(pstrTexto) Then

                    If Not String.IsNullOrEmpty(pstrFirma) Then

                        'Creo la codificacion
                        objCodificacion = New UTF8Encoding

                        Using objAsimetrico As AsymmetricAlgorithm = Me.CrearAlgoritmoAsimetricoFirma()

                            'Genero el hash del texto y transformo la firma a bytes
                            Using objHash As HashAlgorithm = CrearHash()

                                arrTextoEnBytes = objHash.ComputeHash(objCodificacion.GetBytes(pstrTexto))

                            End Using
                            arrFirma = Convert.FromBase64String(pstrFirma)

                            Select Case menmAlgoritmo

                                Case EAlgoritmoAsimetrico.RSA

                                    If Parametros(Of RSAParameters).Publicos.Modulus Is Nothing Then

                                        'Genero los parametros
                                        Parametros(Of RSAParameters).Generar(objAsimetrico)

                                    End If

                                    'Establezco la clave publica
                                    DirectCast(objAsimetrico, RSACryptoServiceProvider).ImportParameters(Parametros(Of RSAParameters).Publicos)

                                    'Verifico datos
                                    blnRetorno = DirectCast(objAsimetrico, RSACryptoServiceProvider).VerifyData(arrTextoEnBytes,
                                                                                                                CrearHash(),
                                                                                                                arrFirma)


                                Case EAlgoritmoAsimetrico.DSA

                                    If Parametros(Of DSAParameters).Publicos.Y Is Nothing Then

                                        'Genero los parametros
                                        Parametros(Of DSAParameters).Generar(objAsimetrico)

                                    End If

                                    'Establezco la clave publica
                                    DirectCast(objAsimetrico, DSACryptoServiceProvider).ImportParameters(Parametros(Of DSAParameters).Publicos)

                                    'Verifico datos
                                    blnRetorno = DirectCast(objAsimetrico, DSACryptoServiceProvider).VerifyData(arrTextoEnBytes, arrFirma)

                                Case EAlgoritmoAsimetrico.Ninguno
                                    Throw New CriptografiaAsimetricaAlgoritmoNuloException()

                            End Select

                        End Using

                    Else

                        Throw New CriptografiaASimetricaClaveNulaException

                    End If

                Else

                    Throw New CriptografiaASimetricaCadenaNulaException

                End If


            Catch objEx As CriptografiaAsimetricaException

                Throw

            Catch objEx As CryptographicException

                Throw New CriptografiaAsimetricaVerificacionFirmaException(objEx)

            Catch objEx As Exception

                Throw New CriptografiaAsimetricaException(objEx)

            End Try

            Return blnRetorno

        End Function


#End Region


#Region "Metodos Privados"


        ''' <summary>
        ''' Crea y devuelve el algoritmo Hash seleccionado
        ''' </summary>
        ''' <returns>Clase Algoritmo usado</returns>
        ''' <remarks></remarks>
        Private Function CrearHash() As HashAlgorithm

            Dim objAlgoritmo As HashAlgorithm = Nothing

            Try

                Select Case menmAlgHash

                    Case EAlgoritmoHash.SHA1
                        objAlgoritmo = New SHA1CryptoServiceProvider

                    Case EAlgoritmoHash.SHA256
                        objAlgoritmo = New SHA256Managed

                    Case EAlgoritmoHash.SHA384
                        objAlgoritmo = New SHA384Managed

                    Case EAlgoritmoHash.SHA512
                        objAlgoritmo = New SHA512Managed

                    Case EAlgoritmoHash.MD5
                        objAlgoritmo = New MD5CryptoServiceProvider

                    Case EAlgoritmoHash.MD160
                        objAlgoritmo = New RIPEMD160Managed

                    Case EAlgoritmoHash.Ninguno
                        Throw New CriptografiaAsimetricaHashNuloException

                End Select

            Catch objEx As Exception

                Throw

            End Try

            Return objAlgoritmo

        End Function


        ''' <summary>
        ''' Crea y devuelve el algoritmo asimetrico RSA u DSA
        ''' </summary>
        ''' <returns>Clase Algoritmo a usar</returns>
        ''' <remarks></remarks>
        Private Function CrearAlgoritmoAsimetrico() As RSACryptoServiceProvider

            Dim objAlgoritmo As RSACryptoServiceProvider = Nothing

            Try

                Select Case menmAlgoritmo

                    Case EAlgoritmoAsimetrico.RSA
                        objAlgoritmo = New RSACryptoServiceProvider()

                    Case EAlgoritmoAsimetrico.DSA
                        'No se puede encriptar/desencriptar con DSA
                        Throw New CriptografiaAsimetricaException

                    Case EAlgoritmoAsimetrico.Ninguno
                        Throw New CriptografiaAsimetricaAlgoritmoNuloException

                End Select

            Catch objEx As Exception

                Throw

            End Try

            Return objAlgoritmo

        End Function


        ''' <summary>
        ''' Crea y devuelve el algoritmo asimetrico RSA u DSA
        ''' </summary>
        ''' <returns>Clase Algoritmo a usar</returns>
        ''' <remarks></remarks>
        Private Function CrearAlgoritmoAsimetricoFirma() As AsymmetricAlgorithm

            Dim objAlgoritmo As AsymmetricAlgorithm = Nothing

            Try

                Select Case menmAlgoritmo

                    Case EAlgoritmoAsimetrico.RSA
                        objAlgoritmo = New RSACryptoServiceProvider()

                    Case EAlgoritmoAsimetrico.DSA
                        objAlgoritmo = New DSACryptoServiceProvider()

                    Case EAlgoritmoAsimetrico.Ninguno
                        Throw New CriptografiaAsimetricaAlgoritmoNuloException

                End Select

            Catch objEx As Exception

                Throw

            End Try

            Return objAlgoritmo

        End Function


        ''' <summary>
        ''' Encripta los datos en bloques de lo que admite la clave (su tamaño menos los 11 bytes del
        ''' relleno); cada bloque cifrado ocupa lo que la clave. Datos de un solo bloque dan lo mismo
        ''' que Encrypt.
        ''' </summary>
        ''' <param name="pobjRSA">Algoritmo con la clave establecida</param>
        ''' <param name="parrDatos">Datos a encriptar</param>
        ''' <returns>Bloques encriptados, uno tras otro</returns>
        Private Shared Function EncriptarEnBloques(ByVal pobjRSA As RSACryptoServiceProvider, ByVal parrDatos() As Byte) As Byte()

            Dim intBloque As Integer = pobjRSA.KeySize \ 8 - 11
            Dim lstEncriptado As New List(Of Byte)
            Dim intInicio As Integer = 0

            Do
                lstEncriptado.AddRange(pobjRSA.Encrypt(parrDatos.Skip(intInicio).Take(intBloque).ToArray(), False))
                intInicio += intBloque
            Loop While intInicio < parrDatos.Length

            Return lstEncriptado.ToArray()

        End Function


        ''' <summary>
        ''' Desencripta bloque a bloque, del tamaño de la clave, lo que dio EncriptarEnBloques. Unos
        ''' datos que no son bloques enteros no vienen de ahí y se rechazan.
        ''' </summary>
        ''' <param name="pobjRSA">Algoritmo con la clave privada establecida</param>
        ''' <param name="parrDatos">Bloques encriptados</param>
        ''' <returns>Datos desencriptados</returns>
        Private Shared Function DesencriptarEnBloques(ByVal pobjRSA As RSACryptoServiceProvider, ByVal parrDatos() As Byte) As Byte()

            Dim intBloque As Integer = pobjRSA.KeySize \ 8
            Dim lstDesencriptado As New List(Of Byte)

            If parrDatos.Length Mod intBloque <> 0 Then
                Throw New CryptographicException("Los datos encriptados no son bloques del tamaño de la clave")
            End If

            For intInicio As Integer = 0 To parrDatos.Length - 1 Step intBloque
                lstDesencriptado.AddRange(pobjRSA.Decrypt(parrDatos.Skip(intInicio).Take(intBloque).ToArray(), False))
            Next

            Return lstDesencriptado.ToArray()

        End Function

#End Region


#Region "Clases"


        ''' <summary>
        ''' Clase de generacion de claves publicas y privadas en formato XML para
        ''' los algoritmos asimetricos.
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()> _
        <CLSCompliant(True)> _
        Public Class Claves


            ''' <summary>
            ''' Clave publica
            ''' </summary>
            ''' <remarks></remarks>
            Private Shared mstrPublica As String
            ''' <summary>
            ''' Clave privada
            ''' </summary>
            ''' <remarks></remarks>
            Private Shared mstrPrivada As String


            ''' <summary>
            ''' Devuleve la clave publica en formato XML
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property Publica() As String
                Get
                    Return mstrPublica
                End Get
            End Property

            ''' <summary>
            ''' Devuelve la clave privada en formato XML
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property Privada() As String
                Get
                    Return mstrPrivada
                End Get
            End Property


            ''' <summary>
            ''' Genera las claves publicas y privadas para el algoritmo asimetrico dado
            ''' </summary>
            ''' <param name="pobjAlgoritmo">Algoritmo asimetrico a utilizar</param>
            ''' <remarks></remarks>
            Public Shared Sub Generar(ByVal pobjAlgoritmo As AsymmetricAlgorithm)

                Try

                    With pobjAlgoritmo

                        'Genero las claves
                        mstrPrivada = .ToXmlString(True)
                        mstrPublica = .ToXmlString(False)

                    End With

                Catch objEx As Exception

                    Throw

                End Try

            End Sub


        End Class


        ''' <summary>
        ''' Clase de generacion de claves publicas y privadas en formato XML
        ''' para los algortmos asimetricos usando parametros
        ''' </summary>
        ''' <typeparam name="T">Clase utilizada</typeparam>
        ''' <remarks></remarks>
        <Serializable()> _
        <CLSCompliant(True)> _
        Public NotInheritable Class Claves(Of T As Structure)


            ''' <summary>
            ''' Clave publica
            ''' </summary>
            ''' <remarks></remarks>
            Private Shared mstrPublica As String
            ''' <summary>
            ''' Clave privada
            ''' </summary>
            ''' <remarks></remarks>
            Private Shared mstrPrivada As String
            ''' <summary>
            ''' Instancia de los parametros establecidos
            ''' </summary>
            ''' <remarks></remarks>
            Private Shared mobjParametros As Parametros(Of T)


            ''' <summary>
            ''' Devuleve la clave publica en formato XML
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property Publica() As String
                Get
                    Return mstrPublica
                End Get
            End Property

            ''' <summary>
            ''' Devuelve la clave privada en formato XML
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property Privada() As String
                Get
                    Return mstrPrivada
                End Get
            End Property
            ''' <summary>
            ''' Devuelve las claves genradas en formato Parametros
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property ParametrosClaves() As Parametros(Of T)
                Get
                    Return mobjParametros
                End Get
            End Property


            ''' <summary>
            ''' Constructor privado
            ''' </summary>
            ''' <remarks></remarks>
            Private Sub New()

            End Sub


            ''' <summary>
            ''' Genera las claves publicas y privadas para el algoritmo asimetrico dado
            ''' </summary>
            ''' <param name="pobjAlgoritmo">Algoritmo asimetrico a utilizar</param>
            ''' <remarks></remarks>
            Public Shared Sub Generar(ByVal pobjAlgoritmo As AsymmetricAlgorithm)

                Try

                    With pobjAlgoritmo

                        'Genero las claves
                        mstrPrivada = .ToXmlString(True)
                        mstrPublica = .ToXmlString(False)

                    End With

                    'Genero los parametros
                    Parametros(Of T).Generar(pobjAlgoritmo)

                    'Las guardo
                    mobjParametros = Parametros(Of T).Instancia()

                Catch objEx As Exception

                    Throw

                End Try

            End Sub

        End Class


        ''' <summary>
        ''' Clase de generacion de parametros para las claves de los algortmos asimetricos 
        ''' soportados
        ''' </summary>
        ''' <typeparam name="T">Clase de os parametros</typeparam>
        ''' <remarks></remarks>
        <Serializable()> _
        <CLSCompliant(True)> _
        Public NotInheritable Class Parametros(Of T As Structure)


            ''' <summary>
            ''' Parametros
            ''' </summary>
            ''' <remarks></remarks>
            Private Shared mobjPrivados As T
            Private Shared mobjPublicos As T


            ''' <summary>
            ''' Devuelve los parametros publicos
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property Publicos() As T
                Get
                    Return mobjPublicos
                End Get
            End Property

            ''' <summary>
            ''' Devuelve los parametro privados
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property Privados() As T
                Get
                    Return mobjPrivados
                End Get
            End Property

            ''' <summary>
            ''' Constructor privado
            ''' </summary>
            ''' <remarks></remarks>
            Friend Sub New()

            End Sub

            ''' <summary>
            ''' Constructor privado que sirve de reserva para la generacion de los 
            ''' parametros
            ''' </summary>
            ''' <param name="objPrivados"></param>
            ''' <param name="objPublicos"></param>
            ''' <remarks></remarks>
            Friend Sub New(ByVal objPrivados As T, ByVal objPublicos As T)

                mobjPrivados = objPrivados
                mobjPublicos = objPublicos

            End Sub


            ''' <summary>
            ''' Genera los parametros de las claves de los algortmos asimetricos
            ''' </summary>
            ''' <param name="pobjAlgoritmo">Algoritmo asimetrico usado</param>
            ''' <remarks></remarks>
            Public Shared Sub Generar(ByVal pobjAlgoritmo As AsymmetricAlgorithm)

                Dim strAlgoritmo As String

                Try

                    strAlgoritmo = pobjAlgoritmo.ToString()

                    Select Case strAlgoritmo

                        Case "System.Security.Cryptography.RSACryptoServiceProvider"

                            With DirectCast(pobjAlgoritmo, RSACryptoServiceProvider)

                                Parametros(Of RSAParameters).Establecer(.ExportParameters(True), .ExportParameters(False))

                            End With

                        Case "System.Security.Cryptography.DSACryptoServiceProvider"

                            With DirectCast(pobjAlgoritmo, DSACryptoServiceProvider)

                                Parametros(Of DSAParameters).Establecer(.ExportParameters(True), .ExportParameters(False))

                            End With

                        Case Else

                            Throw New CriptografiaAsimetricaAlgoritmoNuloException

                    End Select

                Catch objEx As Exception

                    Throw

                End Try

            End Sub

            ''' <summary>
            ''' Establece el valor de los parametros tanto publicos como privados
            ''' </summary>
            ''' <param name="objPublicos">Parametros publicos nuevos</param>
            ''' <param name="objPrivados">Parametros Privados nuevos</param>
            ''' <remarks></remarks>
            Friend Shared Sub Establecer(ByVal objPrivados As T,
                                         ByVal objPublicos As T)

                mobjPrivados = objPrivados
                mobjPublicos = objPublicos

            End Sub


            ''' <summary>
            ''' Genera una nueva instancia de la clase
            ''' </summary>
            ''' <returns>Nueva instancia creada</returns>
            ''' <remarks></remarks>
            Friend Shared Function Instancia() As Parametros(Of T)

                Return New Parametros(Of T)

            End Function

            ''' <summary>
            ''' Genera una nueva instancia de la clase con los parametros propocionados
            ''' </summary>
            ''' <param name="objPrivados">Parametros privados</param>
            ''' <param name="objPublicos">Parametros Publicos</param>
            ''' <returns>Nueva instancia creada</returns>
            ''' <remarks></remarks>
            Friend Shared Function Instancia(ByVal objPrivados As T,
                                             ByVal objPublicos As T) As Parametros(Of T)

                Return New Parametros(Of T)(objPrivados, objPublicos)

            End Function

        End Class


        ''' <summary>
        ''' Clase Generica de instancia de la clases genericas. 
        ''' Implementa el patron Creator (Singleton)
        ''' </summary>
        ''' <typeparam name="T">Tipo de la clase generica</typeparam>
        ''' <remarks></remarks>
        Public Class ClaseGenerica(Of T As {Class, New})

            ''' <summary>
            ''' Constructor por defecto
            ''' </summary>
            ''' <remarks></remarks>
            Public Sub New()

            End Sub

            ''' <summary>
            ''' Devuelve la instancia generica
            ''' </summary>
            ''' <value>Instancia</value>
            ''' <returns>Objeto Instancia generico creado</returns>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property Instancia() As T
                Get
                    Return CreadorClase.Instancia
                End Get
            End Property

            ''' <summary>
            ''' Clase generica privada de instancia
            ''' </summary>
            ''' <remarks></remarks>
            Private Class CreadorClase

                ''' <summary>
                ''' Devuelve la instancia
                ''' </summary>
                ''' <remarks></remarks>
                Public Shared ReadOnly Instancia As T

                ''' <summary>
                ''' Crea una nueva instancia de la clase
                ''' </summary>
                ''' <remarks></remarks>
                Public Sub New()

                End Sub

                ''' <summary>
                ''' Constructor estatico de la clase Creador()
                ''' </summary>
                ''' <remarks></remarks>
                Shared Sub New()

                    Instancia = Activator.CreateInstance(Of T)()

                End Sub

            End Class

        End Class


#End Region


    End Class


    ''' <summary>
    ''' Excepcion de la clase en caso de que el metodo de encriptacion no sea soportado
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class CriptografiaAsimetricaException
        Inherits Exception


        ''' <summary>
        ''' Mensaje de la excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Private Const MENSAJE As String = "Error en la clase de criptografia asimetrica"


        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje asociada</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje de la excepcion</param>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class

    ''' <summary>
    ''' Excepcion ce la clase de criptografia asimetrica
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class CriptografiaAsimetricaAlgoritmoNuloException
        Inherits CriptografiaAsimetricaException


        ''' <summary>
        ''' MEnsaje de la excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Private Const MENSAJE As String = "No se ha establecido el algoritmo asimetrico a usar"


        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje asociada</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje de la excepcion</param>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class


    ''' <summary>
    ''' Excepcion de la clase en caso de que el metodo de encriptacion no sea soportado
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class CriptografiaAsimetricaHashNuloException
        Inherits CriptografiaAsimetricaException


        ''' <summary>
        ''' Mensaje de la excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Private Const MENSAJE As String = "No se ha establecido el algoritmo hash a usar"


        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje asociada</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje de la excepcion</param>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class


    ''' <summary>
    ''' Excepcion de la clase en caso de que el metodo de encriptacion no sea soportado
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class CriptografiaAsimetricaDSAException
        Inherits CriptografiaAsimetricaException


        ''' <summary>
        ''' Mensaje de la excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Private Const MENSAJE As String = "No se puede encriptar/desencriptar con el algoritmo DSA"


        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje asociada</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje de la excepcion</param>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class


    ''' <summary>
    ''' Excepcion EN caso de que la cadena a tratar sea nula
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class CriptografiaASimetricaCadenaNulaException
        Inherits CriptografiaAsimetricaException


        ''' <summary>
        ''' Mensaje de la excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Private Const MENSAJE As String = "La cadena a tratar no puede ser nula"


        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje asociada</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje de la excepcion</param>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class


    ''' <summary>
    ''' Excepcion en caso de que falte la clave
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class CriptografiaASimetricaClaveNulaException
        Inherits CriptografiaAsimetricaException


        ''' <summary>
        ''' Mensaje de la excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Private Const MENSAJE As String = "La clave no puede ser nula"


        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje asociada</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje de la excepcion</param>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class


    ''' <summary>
    ''' Excepcion en caso de fichero invalido
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class CriptografiaAsimetricaFicheroInvalidoException
        Inherits CriptografiaAsimetricaException


        ''' <summary>
        ''' Mensaje de la excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Private Const MENSAJE As String = "No se puede acceder al fichero o es invalido"


        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje asociada</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje de la excepcion</param>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class


    ''' <summary>
    ''' Excepcion en caso de que la encriptacion falle
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class CriptografiaAsimetricaEncriptarException
        Inherits CriptografiaAsimetricaException


        ''' <summary>
        ''' Mensaje de la excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Private Const MENSAJE As String = "Error en la operacion de encriptacion"


        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje asociada</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje de la excepcion</param>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class


    ''' <summary>
    ''' Excepcion en caso de que la firma falle
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class CriptografiaAsimetricaFirmarException
        Inherits CriptografiaAsimetricaException


        ''' <summary>
        ''' Mensaje de la excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Private Const MENSAJE As String = "Error en la operacion de firma"


        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje asociada</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje de la excepcion</param>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class


    ''' <summary>
    ''' Excepcion en caso de que la verificacion de la firma falle
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class CriptografiaAsimetricaVerificacionFirmaException
        Inherits CriptografiaAsimetricaException


        ''' <summary>
        ''' Mensaje de la excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Private Const MENSAJE As String = "Error en la operacion de verificacion de firma"


        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje asociada</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje de la excepcion</param>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class


    ''' <summary>
    ''' Excepcion en caso de que la desencriptacion falle
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class CriptografiaAsimetricaDesencriptarException
        Inherits CriptografiaAsimetricaException


        ''' <summary>
        ''' Mensaje de la excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Private Const MENSAJE As String = "Error en la operacion de desencriptacion"


        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje asociada</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        ''' <summary>
        ''' Crea una excepcion
        ''' </summary>
        ''' <param name="message">Mensaje de la excepcion</param>
        ''' <param name="innerException">Excepcion interna</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class

End Namespace
