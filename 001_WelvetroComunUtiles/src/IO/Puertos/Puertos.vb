' Declares seven exception types derived from PuertoSerieException, each standing for one
' serial-port failure, and an EventArgs subclass that carries port notifications. Every exception
' has the same shape. A private MENSAJE constant holds its default text. Of its four constructors,
' the two without a message argument fall back to that constant, and the two with one pass the
' caller's text through unchanged. PuertoSerieEventArgument has four constructors, and each sets
' only its own group of fields, so a receiver must know which kind of notification it got before
' reading the properties.
Option Strict On
Option Explicit On

#Region " Imports "
Imports System.IO.Ports
Imports Welvetro.Comun.Utiles.IO.Puertos
#End Region

Namespace IO.Puertos
    ''' <summary>
    ''' Stands for an unsupported port file type. All seven types share one base, so a handler
    ''' catching PuertoSerieException receives any of them and must test the concrete type to tell
    ''' them apart.
    ''' </summary>
    <Serializable()> Public Class PuertoSerieTipoArchivoIncorrectoException
        Inherits PuertoSerieException

#Region " Definciciones de constantes "
        Private Const MENSAJE As String = "No se admite el tipo de archivo del puerto"
#End Region


#Region " Constructores "
        ''' <summary>
        ''' With no arguments the text comes from MENSAJE, so every instance built this way carries
        ''' the same fixed message.
        ''' </summary>
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub 'New

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub 'New

        ''' <summary>
        ''' Keeps the default MENSAJE text and hands the original exception to the base as the
        ''' cause; use the two-argument form when the text itself should change.
        ''' </summary>
        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub 'New

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub 'New
#End Region 'Constructores

    End Class

    ''' <summary>
    ''' Stands for a port whose state is not valid for the requested action.
    ''' </summary>
    <Serializable()> Public Class PuertoSerieEstadoIncorrectoException
        Inherits PuertoSerieException

#Region " Definciciones de constantes "
        Private Const MENSAJE As String = "El puerto tiene un estado no válido"
#End Region

#Region " Constructores "
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub 'New

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub 'New

        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub 'New

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub 'New
#End Region

    End Class

    ''' <summary>
    ''' Its default text asks the user to check whether the port is already open.
    ''' </summary>
    <Serializable()> Public Class PuertoSerieAccesoDenegadoException
        Inherits PuertoSerieException

#Region " Definciciones de constantes "
        Private Const MENSAJE As String = "Se deniega el acceso al puerto. Compruebe que no está ya abierto"
#End Region

#Region " Constructores "
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub 'New

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub 'New

        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub 'New

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub 'New
#End Region

    End Class

    ''' <summary>
    ''' Covers a port that is not open. PuertoSeriePuertoDesconectadoException covers the case where
    ''' the port is open but nothing answers on it.
    ''' </summary>
    <Serializable()> Public Class PuertoSeriePuertoNoAbiertoException
        Inherits PuertoSerieException

#Region " Definciciones de constantes "
        Private Const MENSAJE As String = "El puerto especificado no está abierto"
#End Region 'Definciciones de constantes

#Region " Constructores "
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub 'New

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub 'New

        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub 'New

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub 'New
#End Region

    End Class

    <Serializable()> Public Class PuertoSeriePuertoDesconectadoException
        Inherits PuertoSerieException

#Region " Definciciones de constantes "
        Private Const MENSAJE As String = "El puerto esta abierto pero no posee nada conectado"
#End Region

#Region " Constructores "
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub 'New

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub 'New

        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub 'New

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub 'New
#End Region

    End Class

    ''' <summary>
    ''' The default text says only that the operation could not be completed and does not mention
    ''' time, so callers that want to report the limit reached must pass their own message.
    ''' </summary>
    <Serializable()> Public Class PuertoSerieTiempoSuperadoException
        Inherits PuertoSerieException

#Region " Definciciones de constantes "
        Private Const MENSAJE As String = "No se pudo completar la operación"
#End Region

#Region " Constructores "
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub 'New

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub 'New

        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub 'New

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub 'New
#End Region

    End Class

    ''' <summary>
    ''' Covers an I/O operation that was cancelled rather than one that failed.
    ''' </summary>
    <Serializable()> Public Class PuertoSerieOperacionAnuladaException
        Inherits PuertoSerieException

#Region " Definciciones de constantes "
        Private Const MENSAJE As String = "La operación de E/S se ha anulado"
#End Region

#Region " Constructores "
        Public Sub New()
            MyBase.New(MENSAJE)
        End Sub 'New

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub 'New

        Public Sub New(ByVal innerException As Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub 'New

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub 'New
#End Region

    End Class

    ''' <summary>
    ''' Carries three kinds of notification: received text, the port's open and connection flags, or
    ''' a serial error type. Its public setters let a handler change values after the event is
    ''' raised.
    ''' </summary>
    <Serializable(), System.CLSCompliant(True)> Public Class PuertoSerieEventArgument
        Inherits EventArgs

#Region " CONSTRUCTORES "

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Passing Nothing leaves Datos as Nothing. The field initializer runs before this body, so
        ''' the assignment overrides the empty default.
        ''' </summary>
        Public Sub New(ByVal pstrDatos As String)
            mstrDatos = pstrDatos
        End Sub

        Public Sub New(ByVal pbolEstaPuertoAbierto As Boolean, ByVal pbolSinConexion As Boolean)
            mbolEstadoPuerto = pbolEstaPuertoAbierto
            mbolSinConexion = pbolSinConexion
        End Sub

        ''' <summary>
        ''' Only the error type is set here; Datos stays empty and both flags stay False.
        ''' </summary>
        Public Sub New(ByVal penuTipoErrorDatos As SerialError)
            menuTipoErrorDatos = penuTipoErrorDatos
        End Sub
#End Region

#Region " Datos Miembro "

        ''' <summary>
        ''' Starts empty, so the constructors without text never return Nothing from Datos.
        ''' </summary>
        Private mstrDatos As String = String.Empty
        Private mbolEstadoPuerto As Boolean
        Private mbolSinConexion As Boolean
        ''' <summary>
        ''' When no error is given this stays zero, which matches none of the named SerialError
        ''' values.
        ''' </summary>
        Private menuTipoErrorDatos As SerialError
#End Region

#Region " PROPIEDADES "
        Public Property TipoErrorDatos() As SerialError
            Get
                Return menuTipoErrorDatos
            End Get
            Set(ByVal value As SerialError)
                menuTipoErrorDatos = value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes mbolEstadoPuerto; the property name and field name differ, but they
        ''' hold the same flag.
        ''' </summary>
        Public Property PuertoAbierto() As Boolean
            Get
                Return mbolEstadoPuerto
            End Get
            Set(ByVal value As Boolean)
                mbolEstadoPuerto = value
            End Set
        End Property

        Public Property Datos() As String
            Get
                Return mstrDatos
            End Get
            Set(ByVal value As String)
                mstrDatos = value
            End Set
        End Property

        Public Property SinConexion() As Boolean
            Get
                Return mbolSinConexion
            End Get
            Set(ByVal value As Boolean)
                mbolSinConexion = value
            End Set
        End Property
#End Region

    End Class

End Namespace
