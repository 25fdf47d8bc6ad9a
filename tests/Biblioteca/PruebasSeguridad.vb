Imports System.IO
Imports System.Security.Cryptography
Imports Welvetro.Comun.Utiles.Seguridad.Criptografia

''' <summary>
''' Claves, cifrado RSA, hashes y firmas.
''' </summary>
Public Class PruebasSeguridad

    ''' <summary>
    ''' Generates a fresh 1024-bit pair on a throwaway provider and returns the private key text
    ''' that Claves still holds after the provider is disposed. That text also carries the public
    ''' modulus, so the tests pass the same string to both Encriptar and Desencriptar.
    ''' </summary>
    Private Shared Function ClavesRSA() As String
        Using objRSA As New RSACryptoServiceProvider(1024)
            CriptografiaASimetrica.Claves.Generar(objRSA)
        End Using
        Return CriptografiaASimetrica.Claves.Privada
    End Function

    <Fact>
    Public Sub ParesDeClavesYParametros()
        ' Generar fills both the key strings and the parameter structures from the given provider,
        ' and the checks compare them with the provider's own export.
        Using objRSA As New RSACryptoServiceProvider(1024)
            CriptografiaASimetrica.Claves(Of RSAParameters).Generar(objRSA)
            ' <D> is the private exponent element of the RSA key XML, so it must appear in the
            ' private key string and never in the public one.
            Assert.Contains("<D>", CriptografiaASimetrica.Claves(Of RSAParameters).Privada)
            Assert.DoesNotContain("<D>", CriptografiaASimetrica.Claves(Of RSAParameters).Publica)
            ' ExportParameters(False) returns only public values, so Publicos must match its
            ' modulus and leave D as Nothing, while Privados keeps D.
            Assert.Equal(objRSA.ExportParameters(False).Modulus, CriptografiaASimetrica.Parametros(Of RSAParameters).Publicos.Modulus)
            Assert.Null(CriptografiaASimetrica.Parametros(Of RSAParameters).Publicos.D)
            Assert.NotNull(CriptografiaASimetrica.Parametros(Of RSAParameters).Privados.D)
        End Using
        ' DSA is checked only through Parametros(Of DSAParameters), using Y, its public value.
        Using objDSA As New DSACryptoServiceProvider()
            CriptografiaASimetrica.Parametros(Of DSAParameters).Generar(objDSA)
            Assert.Equal(objDSA.ExportParameters(False).Y, CriptografiaASimetrica.Parametros(Of DSAParameters).Publicos.Y)
        End Using
        ' Instancia must hand back the very same object on every read for a given type argument.
        Assert.Same(CriptografiaASimetrica.ClaseGenerica(Of List(Of Integer)).Instancia, CriptografiaASimetrica.ClaseGenerica(Of List(Of Integer)).Instancia)
    End Sub

    <Fact>
    Public Sub CifrarYDescifrarTextoYFicheros()
        Dim strClave As String = ClavesRSA()
        Dim objCripto As New CriptografiaASimetrica(EAlgoritmoAsimetrico.RSA)
        ' The ñ checks that a non-ASCII character survives the round trip.
        Dim strCifrado As String = objCripto.Encriptar("texto secreto ñ", strClave)
        Assert.NotEqual("texto secreto ñ", strCifrado)
        Assert.Equal("texto secreto ñ", objCripto.Desencriptar(strCifrado, strClave))
        Dim strFichero As String = Path.Combine(CarpetaTemporal(), "datos.txt")
        File.WriteAllText(strFichero, "contenido del fichero")
        ' EncriptarFichero returns Base64 text, so the test writes the decoded bytes back over the
        ' source file. DesencriptarFichero then reads raw ciphertext from disk and returns the
        ' plain text.
        Dim strFicheroCifrado As String = objCripto.EncriptarFichero(strFichero, strClave)
        File.WriteAllBytes(strFichero, Convert.FromBase64String(strFicheroCifrado))
        Assert.Equal("contenido del fichero", objCripto.DesencriptarFichero(strFichero, strClave))
        ' Más de lo que cifra la clave de una vez, en texto y en fichero
        Dim strLargo As String = New String("x"c, 300) & "ñ"
        ' 301 characters exceed the 128-byte modulus of a 1024-bit key, so this round trip can
        ' only pass if the data is handled in more than one RSA block.
        Assert.Equal(strLargo, objCripto.Desencriptar(objCripto.Encriptar(strLargo, strClave), strClave))
        File.WriteAllText(strFichero, strLargo)
        File.WriteAllBytes(strFichero, Convert.FromBase64String(objCripto.EncriptarFichero(strFichero, strClave)))
        Assert.Equal(strLargo, objCripto.DesencriptarFichero(strFichero, strClave))
    End Sub

    <Fact>
    Public Sub Cifrado_Errores()
        Dim strClave As String = ClavesRSA()
        Dim objCripto As New CriptografiaASimetrica(EAlgoritmoAsimetrico.RSA)
        ' An empty string counts as missing text, and a key of Nothing has its own exception.
        Assert.Throws(Of CriptografiaASimetricaCadenaNulaException)(Function() objCripto.Encriptar("", strClave))
        Assert.Throws(Of CriptografiaASimetricaClaveNulaException)(Function() objCripto.Encriptar("x", Nothing))
        ' An empty path fails the file check, while a well-formed path to a file that does not
        ' exist surfaces as an encryption error instead.
        Assert.Throws(Of CriptografiaAsimetricaFicheroInvalidoException)(Function() objCripto.EncriptarFichero("", strClave))
        Assert.Throws(Of CriptografiaAsimetricaEncriptarException)(Function() objCripto.EncriptarFichero(Path.Combine(CarpetaTemporal(), "no.txt"), strClave))
        ' New Byte(128) gives 129 bytes, one more than the 128-byte block a 1024-bit key can
        ' decrypt, so decryption must fail.
        Assert.Throws(Of CriptografiaAsimetricaDesencriptarException)(Function() objCripto.Desencriptar(Convert.ToBase64String(New Byte(128) {}), strClave))
        ' DSA only signs, so asking it to encrypt raises the base exception type.
        Assert.Throws(Of CriptografiaAsimetricaException)(Function() New CriptografiaASimetrica(EAlgoritmoAsimetrico.DSA).Encriptar("x", strClave))
    End Sub

    <Fact>
    Public Sub HashesDeTextoYFichero()
        Dim strFichero As String = Path.Combine(CarpetaTemporal(), "h.txt")
        File.WriteAllText(strFichero, "abc")
        ' The parameterless constructor hashes the UTF-8 bytes with MD5 and returns Base64.
        ' WriteAllText writes UTF-8 without a BOM, so hashing the file must give the same result
        ' as hashing the text.
        Dim arrEsperado As Byte() = MD5.Create().ComputeHash(Text.Encoding.UTF8.GetBytes("abc"))
        Assert.Equal(Convert.ToBase64String(arrEsperado), New CriptografiaASimetrica().EncriptarHash("abc"))
        Assert.Equal(Convert.ToBase64String(arrEsperado), New CriptografiaASimetrica().EncriptarHashFichero(strFichero))
        Dim objSha256 As New CriptografiaASimetrica(EAlgoritmoAsimetrico.RSA, EAlgoritmoHash.SHA256)
        Assert.Equal(Convert.ToBase64String(SHA256.Create().ComputeHash(Text.Encoding.UTF8.GetBytes("abc"))), objSha256.EncriptarHash("abc"))
        ' Ninguno as the hash algorithm is rejected instead of producing a hash.
        Assert.Throws(Of CriptografiaAsimetricaHashNuloException)(Function() New CriptografiaASimetrica(EAlgoritmoAsimetrico.RSA, EAlgoritmoHash.Ninguno).EncriptarHash("abc"))
        ' Unlike EncriptarFichero, hashing a missing file raises the invalid-file exception.
        Assert.Throws(Of CriptografiaAsimetricaFicheroInvalidoException)(Function() objSha256.EncriptarHashFichero(Path.Combine(CarpetaTemporal(), "no.txt")))
    End Sub

    ''' <summary>
    ''' Each row pairs an asymmetric algorithm with a hash it signs with.
    ''' </summary>
    <Theory>
    <InlineData(EAlgoritmoAsimetrico.RSA, EAlgoritmoHash.SHA1)>
    <InlineData(EAlgoritmoAsimetrico.RSA, EAlgoritmoHash.MD160)>
    <InlineData(EAlgoritmoAsimetrico.DSA, EAlgoritmoHash.SHA1)>
    Public Sub FirmarYVerificar(ByVal penuAlgoritmo As EAlgoritmoAsimetrico, ByVal penuHash As EAlgoritmoHash)
        Dim objCripto As New CriptografiaASimetrica(penuAlgoritmo, penuHash)
        Dim strFirma As String = objCripto.Firmar("documento")
        ' Verification must fail for any change to the signed text.
        Assert.True(objCripto.VerificarFirma("documento", strFirma))
        Assert.False(objCripto.VerificarFirma("documento cambiado", strFirma))
        ' Otra instancia firma después, y una nueva verifica la primera firma
        Call New CriptografiaASimetrica(penuAlgoritmo, penuHash).Firmar("otro documento")
        ' A second instance signing must not replace the keys, and a third instance must still
        ' verify the first signature, so the key pair outlives the instance that made it.
        Assert.True(New CriptografiaASimetrica(penuAlgoritmo, penuHash).VerificarFirma("documento", strFirma))
    End Sub

    <Fact>
    Public Sub Firma_Errores()
        Dim objDSA As New CriptografiaASimetrica(EAlgoritmoAsimetrico.DSA, EAlgoritmoHash.SHA1)
        ' Signing first ensures a key pair exists, so the next failure comes from the signature
        ' itself.
        objDSA.Firmar("documento")
        ' Ten bytes cannot be a DSA signature, which with SHA-1 is 40 bytes (two 20-byte values).
        Assert.Throws(Of CriptografiaAsimetricaVerificacionFirmaException)(Function() objDSA.VerificarFirma("documento", Convert.ToBase64String(New Byte(9) {})))
        ' An empty signature string is reported with the null-key exception, not the verification
        ' one.
        Assert.Throws(Of CriptografiaASimetricaClaveNulaException)(Function() objDSA.VerificarFirma("documento", ""))
        Assert.Throws(Of CriptografiaASimetricaCadenaNulaException)(Function() objDSA.Firmar(Nothing))
        ' Ninguno as the asymmetric algorithm fails as soon as Firmar is called.
        Assert.Throws(Of CriptografiaAsimetricaAlgoritmoNuloException)(Function() New CriptografiaASimetrica(EAlgoritmoAsimetrico.Ninguno).Firmar("x"))
    End Sub

End Class
