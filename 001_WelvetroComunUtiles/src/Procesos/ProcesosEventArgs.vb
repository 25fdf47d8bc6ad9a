' Event data for a process: its Guid, a configuration string and an EEstadosProcesos state. Each
' constructor with arguments fills in what it is not given with defaults: an empty Guid, an empty
' string and the Down state.
Imports System.Configuration

Namespace Procesos
<Serializable(), SettingsSerializeAs(SettingsSerializeAs.Xml)> _
Public Class ProcesosEventArgs
    Inherits EventArgs
    Private mGuidProceso As Guid
    Private mstrXmlConfiguracion As String
    Private menuEstado As EEstadosProcesos

    ''' <summary>
    ''' Unlike the other constructors, this leaves XmlConfiguracion as Nothing and Estado at the
    ''' enum's default value.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByVal pGuidProceso As Guid)
        mGuidProceso = pGuidProceso
        mstrXmlConfiguracion = String.Empty
        menuEstado = EEstadosProcesos.Down
    End Sub

    Public Sub New(ByVal pstrXmlConfiguracion As String)
        mstrXmlConfiguracion = pstrXmlConfiguracion
        ' Assigning Nothing to a Guid yields Guid.Empty.
        mGuidProceso = Nothing
        menuEstado = EEstadosProcesos.Down
    End Sub

    Public Sub New(ByVal pGuidProceso As Guid, ByVal pstrXmlConfiguracion As String)
        mGuidProceso = pGuidProceso
        mstrXmlConfiguracion = pstrXmlConfiguracion
        menuEstado = EEstadosProcesos.Down
    End Sub

    ''' <summary>
    ''' The state given here replaces the Down default that the other constructors use.
    ''' </summary>
    Public Sub New(ByVal pGuidProceso As Guid, ByVal penuEstado As EEstadosProcesos)
        mGuidProceso = pGuidProceso
        menuEstado = penuEstado
        mstrXmlConfiguracion = String.Empty
    End Sub

    Public Sub New(ByVal penuEstado As EEstadosProcesos)
        menuEstado = penuEstado
        mGuidProceso = Nothing
        mstrXmlConfiguracion = String.Empty
    End Sub

    Public Property XmlConfiguracion() As String
        Get
            Return mstrXmlConfiguracion
        End Get
        Set(ByVal value As String)
            mstrXmlConfiguracion = value
        End Set
    End Property

    Public Property GuidProceso() As Guid
        Get
            Return mGuidProceso
        End Get
        Set(ByVal value As Guid)
            mGuidProceso = value
        End Set
    End Property

    Public Property Estado() As EEstadosProcesos
        Get
            Return menuEstado
        End Get
        Set(ByVal value As EEstadosProcesos)
            menuEstado = value
        End Set
    End Property
End Class
End Namespace
