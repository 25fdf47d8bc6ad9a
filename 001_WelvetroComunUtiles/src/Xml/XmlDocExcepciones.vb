' Exception hierarchy for the XML helpers: XmlDocException derives from System.Exception and every
' other class here derives from it, so one Catch of XmlDocException covers them all. Each class
' repeats the same four constructors: none, a message, an inner exception, or both. The two
' without message text fall back to that class's private MENSAJE. XmlDoc and SerializaDinamico
' catch framework exceptions and rethrow them as these types, keeping the original as
' InnerException.
Namespace Xml

    ''' <summary>
    ''' Excepcion del dominio <see cref="Xml">XML</see> del arbol <see cref="Welvetro.Comun.Utiles">Welvetro.Comun.Utiles</see>
    ''' </summary>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class XmlDocException
        Inherits System.Exception

        ''' <summary>
        ''' Private, so subclasses cannot see it; each declares its own MENSAJE, and this text is
        ''' used only by XmlDocException's own constructors.
        ''' </summary>
        Private Const MENSAJE As String = "Error en la clase de tratamiento de XML"

        Public Sub New()
            MyBase.New(MENSAJE)
            MyBase.Finalize()
        End Sub

        ''' <summary>
        ''' A message alone sets no InnerException, as with XmlDocFicheroExistenteException and
        ''' XmlDocNoSerializableException thrown by SerializaDinamico.
        ''' </summary>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' The message stays the fixed MENSAJE; the cause's own text is reachable only through
        ''' InnerException. XmlDoc uses this form as its catch-all for any exception it does not map
        ''' to a subclass.
        ''' </summary>
        Public Sub New(ByVal innerException As System.Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)

        End Sub

    End Class

    ''' <summary>
    ''' Excepcion del dominio <see cref="Xml">XML</see> del arbol <see cref="Welvetro.Comun.Utiles">Welvetro.Comun.Utiles</see>
    ''' </summary>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class XmlDocFormatoIncorrectoException
        Inherits XmlDocException

        ''' <summary>
        ''' Used when XmlDoc wraps an XmlException from ValidarXML or ValidarFicheroXML, or a
        ''' UriFormatException from ValidarEsquema.
        ''' </summary>
        Private Const MENSAJE As String = "El formato del fichero XML no es correcto"

        Public Sub New()
            MyBase.New(MENSAJE)
            MyBase.Finalize()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Subclass constructors hand their own MENSAJE to the base message-and-inner constructor,
        ''' so the base's MENSAJE never replaces it.
        ''' </summary>
        Public Sub New(ByVal innerException As System.Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)

        End Sub

    End Class

    ''' <summary>
    ''' Excepcion del dominio <see cref="Xml">XML</see> del arbol <see cref="Welvetro.Comun.Utiles">Welvetro.Comun.Utiles</see>
    ''' </summary>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class XmlDocValorNuloException
        Inherits XmlDocException

        ''' <summary>
        ''' ValidarEsquema raises this for an ArgumentNullException, as from a Nothing file or
        ''' schema path.
        ''' </summary>
        Private Const MENSAJE As String = "El valor del fichero XML es nulo"

        Public Sub New()
            MyBase.New(MENSAJE)
            MyBase.Finalize()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal innerException As System.Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)

        End Sub

    End Class

    ''' <summary>
    ''' Excepcion del dominio <see cref="Xml">XML</see> del arbol <see cref="Welvetro.Comun.Utiles">Welvetro.Comun.Utiles</see>
    ''' </summary>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class XmlDocFicheroInexistenteException
        Inherits XmlDocException

        ''' <summary>
        ''' Raised by ValidarEsquema when the XML or schema file is missing, wrapping the
        ''' FileNotFoundException.
        ''' </summary>
        Private Const MENSAJE As String = "No se encuentra el fichero"

        Public Sub New()
            MyBase.New(MENSAJE)
            MyBase.Finalize()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal innerException As System.Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)

        End Sub

    End Class

    ''' <summary>
    ''' Excepcion del dominio <see cref="Xml">XML</see> del arbol <see cref="Welvetro.Comun.Utiles">Welvetro.Comun.Utiles</see>
    ''' </summary>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class XmlDocValidacionEsquemaException
        Inherits XmlDocException

        ''' <summary>
        ''' Wraps an XmlException raised while ValidarEsquema reads the schema or the document;
        ''' validation messages reported through the handler are returned as text, not thrown.
        ''' </summary>
        Private Const MENSAJE As String = "Se ha producido un error en la validacion del esquema"

        Public Sub New()
            MyBase.New(MENSAJE)
            MyBase.Finalize()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' The original XmlException, with its line and position, stays in InnerException; the
        ''' message shown is the fixed text.
        ''' </summary>
        Public Sub New(ByVal innerException As System.Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)

        End Sub

    End Class
    ''' <summary>
    ''' Excepcion del dominio <see cref="Xml">XML</see> del arbol <see cref="Welvetro.Comun.Utiles">Welvetro.Comun.Utiles</see>
    ''' </summary>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class XmlDocSerializarException
        Inherits XmlDocException

        ''' <summary>
        ''' SerializaDinamico.Serializa throws this around any failure inside
        ''' XmlSerializer.Serialize, for both the string and the file form.
        ''' </summary>
        Private Const MENSAJE As String = "Error al serializar"

        Public Sub New()
            MyBase.New(MENSAJE)
            MyBase.Finalize()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal innerException As System.Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)

        End Sub

    End Class

    ''' <summary>
    ''' Excepcion del dominio <see cref="Xml">XML</see> del arbol <see cref="Welvetro.Comun.Utiles">Welvetro.Comun.Utiles</see>
    ''' </summary>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class XmlDocDeserializarException
        Inherits XmlDocException

        ''' <summary>
        ''' Wraps any failure of either DesSerializa, including bad XML text and a stream already at
        ''' its end.
        ''' </summary>
        Private Const MENSAJE As String = "Error al deserializar"

        Public Sub New()
            MyBase.New(MENSAJE)
            MyBase.Finalize()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal innerException As System.Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)

        End Sub

    End Class

    ''' <summary>
    ''' Excepcion del dominio <see cref="Xml">XML</see> del arbol <see cref="Welvetro.Comun.Utiles">Welvetro.Comun.Utiles</see>
    ''' </summary>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class XmlDocNoSerializableException
        Inherits XmlDocException

        ''' <summary>
        ''' Thrown only by the file form of Serializa, with a message built from the object's
        ''' ToString.
        ''' </summary>
        Private Const MENSAJE As String = "Objeto no serializable"

        Public Sub New()
            MyBase.New(MENSAJE)
            MyBase.Finalize()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal innerException As System.Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)

        End Sub

    End Class

    ''' <summary>
    ''' Excepcion del dominio <see cref="Xml">XML</see> del arbol <see cref="Welvetro.Comun.Utiles">Welvetro.Comun.Utiles</see>
    ''' </summary>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class XmlDocFicheroExistenteException
        Inherits XmlDocException

        ''' <summary>
        ''' The file form of Serializa passes its own message naming the path, so this text appears
        ''' only through the parameterless constructor.
        ''' </summary>
        Private Const MENSAJE As String = "No es posible la serializacion, fichero existente"

        Public Sub New()
            MyBase.New(MENSAJE)
            MyBase.Finalize()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal innerException As System.Exception)
            MyBase.New(MENSAJE, innerException)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)

        End Sub

    End Class

End Namespace
