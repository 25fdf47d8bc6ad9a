''' <summary>
''' Enumerations choosing a boolean text style and a text encoding.
''' </summary>
Public Enum ETipoBoleano
    TrueFalse
    VerdaderoFalso
    SiNo
End Enum

Public Enum EEncoding
    [DEFAULT]
    ASCII
    UTF7
    UTF8
    UNICODE
    BIGENDIANUNICODE
End Enum
