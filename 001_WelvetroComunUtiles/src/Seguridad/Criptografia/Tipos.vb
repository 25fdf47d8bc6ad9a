' Enumerations selecting a symmetric, asymmetric, hash or keyed hash algorithm by name. In each
' one the first member, Ninguno, has value zero, so an unset field of any of these types means
' none.
Namespace Seguridad.Criptografia

    ''' <remarks>
    ''' http://msdn.microsoft.com/es-es/library/1c9txz50%29.aspx
    ''' </remarks>
    <System.Serializable()> _
    <CLSCompliant(True)> _
    Public Enum EAlgoritmoSimetrico
        Ninguno
        DES
        RC2
        TripleDES
        Rijndael
    End Enum

    ''' <remarks>
    ''' http://msdn.microsoft.com/en-us/library/k3a0xeh4.aspx
    ''' </remarks>
    <System.Serializable()> _
    <CLSCompliant(True)> _
    Public Enum EAlgoritmoAsimetrico
        Ninguno
        RSA
        DSA
    End Enum

    ''' <summary>
    ''' Values follow declaration order, and these types are serializable, so inserting a member
    ''' shifts the stored value of every later one.
    ''' </summary>
    <System.Serializable()> _
    <CLSCompliant(True)> _
    Public Enum EAlgoritmoHash
        Ninguno
        SHA1
        SHA256
        SHA384
        SHA512
        MD5
        MD160
    End Enum

    <System.Serializable()> _
    <CLSCompliant(True)> _
    Public Enum EAlgoritmoKeyedHash
        Ninguno
        HMACSHA1
        HMACSHA256
        HMACSHA384
        HMACSHA512
        HMACMD5
        HMACMD160
        MACTripleDES
    End Enum

End Namespace
