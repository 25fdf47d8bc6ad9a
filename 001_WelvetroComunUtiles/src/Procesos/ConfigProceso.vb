' Describes one process to be loaded dynamically: an identifier, the assembly path and full class
' name to load it from, its execution type and its list of schedules. The attributes label the
' properties for a property grid and hide IdProceso from it. SettingsSerializeAs marks the class
' for XML storage by the settings infrastructure. Conversion to and from a string goes through one
' SerializaDinamico instance shared by all ConfigProceso objects.
Imports Welvetro.Comun.Utiles.Scheduled
Imports Welvetro.Comun.Utiles.Xml
Imports System.ComponentModel
Imports System.Configuration

Namespace Procesos
<Serializable(), SettingsSerializeAs(SettingsSerializeAs.Xml)> _
Public Class ConfigProceso
    Private mIdProceso As Guid
    Private mstrRutaNombreEnsamblado As String
    Private mstrNombreCompletoClase As String
    Private menuTipoProceso As ETipoProceso
    ''' <summary>
    ''' The list is never Nothing on a new instance, but the setter stores whatever it receives,
    ''' Nothing included.
    ''' </summary>
    Private mListaConfigProgramaciones As New ConfigProgramacionCollection
    ''' <summary>
    ''' This is Shared, so it is created once for the type and reused by both ToXmlString and
    ''' ToObjetoConfigProceso.
    ''' </summary>
    Private Shared mobjXmlSerialize As New SerializaDinamico(Of ConfigProceso)
#Region "Propiedades"

    <DisplayName("Programaciones de ejecución") _
    , Description("Lista de programaciones de la ejecución del proceso. Se puede programar un proceso para que solo se ejecute ciertas ocasiones, o en intervalos de tiempo concretos")> _
    Public Property ListaConfigProgramaciones() As ConfigProgramacionCollection
        Get
            Return mListaConfigProgramaciones
        End Get
        Set(ByVal value As ConfigProgramacionCollection)
            mListaConfigProgramaciones = value
        End Set
    End Property

    <DisplayName("Tipo de proceso") _
            , Description("Enumeración de tipos de procesos según su comportamiento de ejecución." &
                    "Persistente_Activo  ' Timer que lanzará la ejecución de una tarea con menos de X minutos pudiendo solaparse en la ejecución. " &
                    "Persistente_Pasivo  ' Un proceso que mantiene una escucha por un dispositivo ( Socket , Puerto Serie , ) " &
                    "Programado          ' Una tarea programada de más de un minuto que se lanza mediante un Hilo independiente con un buble infinito. " &
                    "BajoDemanda =       ' Un proceso que se invoca bajo un evento y dispara un hilo con un inicio y fin de ejecución que se gestiona mediante un POOL de conexiones.")> _
    Public Property TipoProceso() As ETipoProceso
        Get
            Return menuTipoProceso
        End Get
        Set(ByVal value As ETipoProceso)
            menuTipoProceso = value
        End Set
    End Property

    ''' <summary>
    ''' The value is matched against type full names. ObjetoDinamico.CargaEnsamblado, if given it,
    ''' ignores case and surrounding spaces.
    ''' </summary>
    <DisplayName("Nombre completo de clase") _
    , Description("Se debe indicar el nombre de clase completo con todos sus namespaces de jeraquía. Este objeto será cargado dinámicamente por la aplicación desde el ensamblado que se especifique: Ejemplo Welvetro.Comun.Procesos.ProcesoBase .")> _
    Public Property NombreCompletoClase() As String
        Get
            Return mstrNombreCompletoClase
        End Get
        Set(ByVal value As String)
            mstrNombreCompletoClase = value
        End Set
    End Property
    ''' <summary>
    ''' Browsable(False) keeps the identifier out of the property grid, so the user cannot edit it
    ''' there.
    ''' </summary>
    <Browsable(False)> _
    Public Property IdProceso() As Guid
        Get
            Return mIdProceso
        End Get
        Set(ByVal value As Guid)
            mIdProceso = value
        End Set
    End Property

    <DisplayName("Ensamblado") _
    , Description("Ruta completa o relativa con el nombre del ensamblado del cual se va a cargar la clase dinámicamente")> _
    Public Property RutaNombreEnsamblado() As String
        Get
            Return mstrRutaNombreEnsamblado
        End Get
        Set(ByVal value As String)
            mstrRutaNombreEnsamblado = value
        End Set
    End Property
#End Region

    Public Sub New()
        ' This repeats the field initializer, so the list is an empty collection right after
        ' construction.
        mListaConfigProgramaciones = New ConfigProgramacionCollection
    End Sub

    Public Shared Function ToXmlString(ByVal pobjConfigNotificacion As ConfigProceso) As String
        Return mobjXmlSerialize.SerializaXML(pobjConfigNotificacion)
    End Function

    ''' <summary>
    ''' No instance is needed: the caller receives whatever object DesSerializaXML builds from the
    ''' string.
    ''' </summary>
    Public Shared Function ToObjetoConfigProceso(ByVal pstrXML As String) As ConfigProceso
        Return mobjXmlSerialize.DesSerializaXML(pstrXML)
    End Function

End Class
End Namespace
