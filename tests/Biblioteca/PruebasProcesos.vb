Imports Welvetro.Comun.Utiles.Log
Imports Welvetro.Comun.Utiles.Procesos
Imports Welvetro.Comun.Utiles.Scheduled

''' <summary>
''' Un proceso de prueba que implementa IProceso, cargado por su nombre desde este ensamblado.
''' </summary>
Public Class ProcesoDePrueba
    Implements IProceso
    ''' <summary>
    ''' Only Arrancar, Inicializa and the two Dame functions do any work; the other members are
    ''' empty so the loader tests can create this class by name.
    ''' </summary>
    Public Property IdProceso As Guid Implements IProceso.IdProceso
    Public Property Nombre As String = "prueba" Implements IProceso.Nombre
    Public Property Acciones As Queue(Of EAccionesProcesos) Implements IProceso.Acciones
    Public Property TipoProceso As ETipoProceso Implements IProceso.TipoProceso
    Public Property Estado As EEstadosProcesos Implements IProceso.Estado
    Public Property Configuracion As String Implements IProceso.Configuracion
    Public Property Programacion As Programacion Implements IProceso.Programacion
    Public Property Traza As Traza Implements IProceso.Traza
    Public Property OnArrancado As IProceso.ArrancadoEventHandler Implements IProceso.OnArrancado
    Public Property OnParado As IProceso.ParadoEventHandler Implements IProceso.OnParado
    Public Property OnCaido As IProceso.CaidoEventHandler Implements IProceso.OnCaido
    Public Property OnMiestado As IProceso.MiEstadoEventHandler Implements IProceso.OnMiestado
    Public Property OnMiConfiguracion As IProceso.MiConfiguracionEventHandler Implements IProceso.OnMiConfiguracion
    Public Sub Parar() Implements IProceso.Parar
    End Sub
    Public Sub PararInmediato() Implements IProceso.PararInmediato
    End Sub
    ''' <summary>
    ''' Sets the state to Up and raises OnArrancado only when a handler has been assigned. The test
    ''' reads the state back from the event arguments.
    ''' </summary>
    Public Sub Arrancar() Implements IProceso.Arrancar
        Estado = EEstadosProcesos.Up
        OnArrancado?.Invoke(Me, New ProcesosEventArgs(IdProceso, Estado))
    End Sub
    ''' <summary>
    ''' Keeps the XML as given; the flag for reading configuration from the database is not used.
    ''' </summary>
    Public Sub Inicializa(pstrXmlConfiguracion As String, pbolObtenerConfigdeBBDD As Boolean) Implements IProceso.Inicializa
        Configuracion = pstrXmlConfiguracion
    End Sub
    Public Function DameEstado() As EEstadosProcesos Implements IProceso.DameEstado
        Return Estado
    End Function
    Public Sub BeginDameEstado() Implements IProceso.BeginDameEstado
    End Sub
    Public Function DameConfiguracion() As String Implements IProceso.DameConfiguracion
        Return Configuracion
    End Function
    Public Sub BeginDameConfiguracion() Implements IProceso.BeginDameConfiguracion
    End Sub
    Public Sub CambiaConfiguracion(pstrXmlConfiguracion As String) Implements IProceso.CambiaConfiguracion
    End Sub
    Public Sub BeginCambiaConfiguracion() Implements IProceso.BeginCambiaConfiguracion
    End Sub
    ''' <summary>
    ''' Always reports True.
    ''' </summary>
    Public Function ProcesaAcciones() As Boolean Implements IProceso.ProcesaAcciones
        Return True
    End Function
End Class

''' <summary>
''' Adds nothing of its own. Loading it by name shows that the exact class is chosen even though its
''' base class also implements IProceso.
''' </summary>
Public Class OtroProcesoDePrueba
    Inherits ProcesoDePrueba
End Class

''' <summary>
''' Carga dinámica de procesos y su configuración en XML.
''' </summary>
Public Class PruebasProcesos

    ''' <summary>
    ''' Location of this test assembly, which contains both process classes.
    ''' </summary>
    Private ReadOnly mstrEnsamblado As String = GetType(ProcesoDePrueba).Assembly.Location

    <Fact>
    Public Sub CargaUnProcesoPorSuNombre()
        Dim objCarga As New ObjetoDinamicoProceso
        ' The class name is given in lower case and still found, so the lookup does not depend on
        ' case.
        objCarga.CargaEnsamblado(mstrEnsamblado, "pruebas.otroprocesodeprueba")
        Assert.True(objCarga.EnsambladoValido)
        Assert.IsType(Of OtroProcesoDePrueba)(objCarga.Objeto)
        ' Objeto returns the same instance each time. CrearNuevoObjeto builds a fresh one, of the
        ' loaded class by default or of the class named.
        Assert.Same(objCarga.Objeto, objCarga.Objeto)
        Assert.NotSame(objCarga.Objeto, objCarga.CrearNuevoObjeto())
        Assert.IsType(Of ProcesoDePrueba)(objCarga.CrearNuevoObjeto("Pruebas.ProcesoDePrueba"))
        Dim objArrancado As ProcesosEventArgs = Nothing
        objCarga.Objeto.OnArrancado = Sub(s, e) objArrancado = e
        objCarga.Objeto.Arrancar()
        Assert.Equal(EEstadosProcesos.Up, objArrancado.Estado)
    End Sub

    <Fact>
    Public Sub Carga_SinClaseQueCoincidaOFicheroInexistente()
        Dim objCarga As New ObjetoDinamicoProceso
        ' An unmatched class name leaves the loader invalid and without an object. In that state
        ' CrearNuevoObjeto also gives Nothing, even for a class that exists.
        objCarga.CargaEnsamblado(mstrEnsamblado, "Pruebas.NoExiste")
        Assert.False(objCarga.EnsambladoValido)
        Assert.Null(objCarga.Objeto)
        Assert.Null(objCarga.CrearNuevoObjeto("Pruebas.ProcesoDePrueba"))
        ' With no class name, an object is still created from the assembly.
        objCarga.CargaEnsamblado(mstrEnsamblado, Nothing)
        Assert.NotNull(objCarga.Objeto)
        ' A missing assembly file raises an exception instead of just leaving the loader invalid.
        Assert.Throws(Of Exception)(Sub() objCarga.CargaEnsamblado("/no/existe.dll"))
    End Sub

    <Fact>
    Public Sub ConfiguracionDeProcesosEnXml()
        Dim objConfig As New ConfigProceso With {.IdProceso = Guid.NewGuid(), .NombreCompletoClase = "Pruebas.ProcesoDePrueba",
                                                 .RutaNombreEnsamblado = mstrEnsamblado, .TipoProceso = ETipoProceso.Programado}
        objConfig.ListaConfigProgramaciones.Add(New ConfigProgramacion(ETipoProgramacion.PorMinutos) With {.Minutos = 5})
        ' A round trip through XML keeps the id, the process type, and the scheduled entry's type
        ' and minutes.
        Dim objVuelta As ConfigProceso = ConfigProceso.ToObjetoConfigProceso(ConfigProceso.ToXmlString(objConfig))
        Assert.Equal(objConfig.IdProceso, objVuelta.IdProceso)
        Assert.Equal(ETipoProceso.Programado, objVuelta.TipoProceso)
        Assert.Equal(5, objVuelta.ListaConfigProgramaciones.Single().Minutos)
        Assert.Equal(ETipoProgramacion.PorMinutos, objVuelta.ListaConfigProgramaciones.Single().TipoProgramacion)
        ' A collection mixing a filled configuration and an empty one writes the class name as an
        ' element, and SerializaDinamico reads both items back.
        Dim colProcesos As New ConfigProcesoCollection From {objConfig, New ConfigProceso}
        Assert.Contains("<NombreCompletoClase>Pruebas.ProcesoDePrueba</NombreCompletoClase>", colProcesos.ToString())
        Assert.Equal(2, New Welvetro.Comun.Utiles.Xml.SerializaDinamico(Of ConfigProcesoCollection)().DesSerializaXML(colProcesos.ToString()).Count)
        ' Built only from XML text, the arguments default to the Down state and an empty Guid.
        Dim objArgs As New ProcesosEventArgs("<x/>")
        Assert.Equal(EEstadosProcesos.Down, objArgs.Estado)
        Assert.Equal(Guid.Empty, objArgs.GuidProceso)
    End Sub

End Class
