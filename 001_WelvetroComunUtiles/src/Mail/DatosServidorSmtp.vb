' Holds the settings of one SMTP server (host, user, password, port and SSL flag), which SendMail
' copies into its SmtpClient when they are assigned. The attributes drive a property grid:
' ExpandableObjectConverter lets the object be expanded in place, DisplayName and Description
' label each property, and PasswordPropertyText masks the password. A port of 0 is never stored,
' because both the port setter and the full constructor replace it with the default port 25.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace Mail
<Serializable()> _
<TypeConverter(GetType(ExpandableObjectConverter)), Description("Expandir para ver las opciones.")> _
Public Class DatosServidorSmtp

#Region "Declaraciones"
    Private mstrSmtpServidor As String
    Private mstrSmtpUsuario As String
    Private mstrSmtpPwd As String
    Private mintSmtpServerPort As Integer
    Private mbolsmtpSSL As Boolean
#End Region

    ''' <summary>
    ''' Default SMTP port, used whenever a port of 0 is given.
    ''' </summary>
    Private Shared kPUERTOSMTP As Integer = 25

#Region "Propiedades Públicas"
    <DisplayName("Conexión SSL"), _
     Description("Si se indica TRUE, se indica que la conexión será mediante SSL")> _
    Public Property smtpSSL() As Boolean
        Get
            Return mbolsmtpSSL
        End Get
        Set(ByVal value As Boolean)
            mbolsmtpSSL = value
        End Set
    End Property

    <DisplayName("Puerto TCP-IP SMTP"), _
        Description("Puerto TCP-IP donde escucha el servidor SMTP")> _
    Public Property SmtpServerPort() As Integer
        Get
            Return Me.mintSmtpServerPort
        End Get
        Set(ByVal value As Integer)
            ' Only 0 means "use the default": setting 0 stores 25, while any other value, negative
            ' ones included, is stored unchanged.
            If (value = 0) Then
                mintSmtpServerPort = kPUERTOSMTP
            Else
                mintSmtpServerPort = value
            End If
        End Set
    End Property

    <DisplayName("Password SMTP"), _
        Description("Password de conexión al servidor SMTP"), _
    PasswordPropertyText(True)> _
    Public Property SmtpPwd() As String
        Get
            Return mstrSmtpPwd
        End Get
        Set(ByVal value As String)
            mstrSmtpPwd = value
        End Set
    End Property

    <DisplayName("Usuario SMTP"), _
    Description("Usuario o Login de conexión al servidor SMTP")> _
    Public Property SmtpUsuario() As String
        Get
            Return mstrSmtpUsuario
        End Get
        Set(ByVal value As String)
            mstrSmtpUsuario = value
        End Set
    End Property

    <DisplayName("Servidor SMTP"), _
    Description("Nombre o IP del servidor SMTP")> _
    Public Property SmtpServidor() As String
        Get
            Return mstrSmtpServidor
        End Get
        Set(ByVal Value As String)
            mstrSmtpServidor = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Empty strings rather than Nothing, so a new instance can be read without null checks. The
    ''' port starts at 25 and SSL is off.
    ''' </summary>
    Sub New()
        mstrSmtpServidor = String.Empty
        mstrSmtpUsuario = String.Empty
        mstrSmtpPwd = String.Empty
        mintSmtpServerPort = kPUERTOSMTP
        mbolsmtpSSL = False
    End Sub

    Sub New(ByVal pstrSmtpServidor As String, ByVal pstrSmtpUsuario As String, ByVal pstrSmtpPwd As String, ByVal pintSmtpServerPort As Integer, ByVal pbolsmtpSSL As Boolean)
        mstrSmtpServidor = pstrSmtpServidor
        mstrSmtpUsuario = pstrSmtpUsuario
        mstrSmtpPwd = pstrSmtpPwd
        ' This repeats the SmtpServerPort setter's rule because the field is written directly:
        ' New(host, user, pwd, 0, True) ends with port 25.
        If (pintSmtpServerPort = 0) Then
            mintSmtpServerPort = kPUERTOSMTP
        Else
            mintSmtpServerPort = pintSmtpServerPort
        End If
        mbolsmtpSSL = pbolsmtpSSL
    End Sub
End Class
End Namespace
