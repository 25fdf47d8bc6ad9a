Namespace IO.Puertos
''' <summary> Excepción base de los errores del puerto serie </summary> 
''' <remarks></remarks>
<Serializable()> _
Public Class PuertoSerieException : Inherits Exception
    ''' <summary>
    ''' Default text for the parameterless and inner-exception constructors.
    ''' </summary>
    Private Const MENSAJE As String = "Error en la clase base de Puerto Serie"

    Public Sub New()
        MyBase.New(MENSAJE)
        Finalize()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    ''' <summary>
    ''' Keeps the default message while carrying the original exception as inner exception. Abrir
    ''' and Enviar use it for failures they do not classify.
    ''' </summary>
    Public Sub New(ByVal innerException As Exception)
        MyBase.New(MENSAJE, innerException)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub


End Class


''' <summary> Se lanzar este error cuando se intenta abrir un puerto y el puerto especificado ya está abierto </summary> 
''' <remarks></remarks>
<Serializable()> _
Public Class PuertoSeriePuertoAbiertoException : Inherits PuertoSerieException

    ''' <summary>
    ''' Abrir raises this type when SerialPort.Open reports the port already open.
    ''' </summary>
    Private Const MENSAJE As String = "El puerto especificado está abierto"

    Public Sub New()
        MyBase.New(MENSAJE)
        Finalize()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal innerException As Exception)
        MyBase.New(MENSAJE, innerException)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class


''' <summary> Se lanza este error cuando el puerto especificado no se puede encontrar o no se puede abrir </summary> 
''' <remarks></remarks>
<Serializable()> _
Public Class PuertoSeriePuertoIncorrectoException : Inherits PuertoSerieException

    Private Const MENSAJE As String = "El puerto especificado no se encuentra o no se puede abrir"

    Public Sub New()
        MyBase.New(MENSAJE)
        Finalize()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal innerException As Exception)
        MyBase.New(MENSAJE, innerException)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class


''' <summary> Una o varias de las propiedades de esta instancia no son válidas </summary> 
''' <remarks></remarks>
<Serializable()> _
Public Class PuertoSeriePropiedadesIncorrectasException : Inherits PuertoSerieException

    ''' <summary>
    ''' Abrir raises this when SerialPort rejects a setting with ArgumentOutOfRangeException, for
    ''' example EBitsDatos.Ninguno or a baud rate of zero.
    ''' </summary>
    Private Const MENSAJE As String = "Una o varias de las propiedades de esta instancia no son válidas"

    Public Sub New()
        MyBase.New(MENSAJE)
        Finalize()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal innerException As Exception)
        MyBase.New(MENSAJE, innerException)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class


''' <summary> El nombre del puerto no puede estar vacío </summary> 
''' <remarks></remarks>
<Serializable()> _
Public Class PuertoSerieNombreVacioException : Inherits PuertoSerieException

    Private Const MENSAJE As String = "El nombre del puerto no puede estar vacío"

    Public Sub New()
        MyBase.New(MENSAJE)
        Finalize()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal innerException As Exception)
        MyBase.New(MENSAJE, innerException)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class


''' <summary> El nombre del puerto no empieza por 'COM' o no es un nombre válido </summary> 
''' <remarks></remarks>
<Serializable()> _
Public Class PuertoSerieNombreIncorrectoException : Inherits PuertoSerieException

    ''' <summary>
    ''' Abrir raises this when the name is missing from the system's port list, or when SerialPort
    ''' refuses a name not starting with COM.
    ''' </summary>
    Private Const MENSAJE As String = "El nombre del puerto no empieza por 'COM' o no es un nombre válido"

    Public Sub New()
        MyBase.New(MENSAJE)
        Finalize()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal innerException As Exception)
        MyBase.New(MENSAJE, innerException)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class

End Namespace
