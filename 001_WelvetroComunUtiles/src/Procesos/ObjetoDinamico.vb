' Loads an assembly from a file and creates objects of a type in it that is chosen at run time.
' CargaEnsamblado records the first non-abstract type that implements the interface IClase,
' optionally narrowed to one full class name. CrearNuevoObjeto instantiates that type through its
' parameterless constructor, and Objeto caches one such instance until the next load.
' ObjetoDinamicoProceso fixes IClase to IProceso.
Imports System.IO
Imports System.Reflection
Namespace Procesos
''' <summary>
''' IClase must be an interface for any type to match, because the search uses GetInterface, which
''' looks only at implemented interfaces.
''' </summary>
Public MustInherit Class ObjetoDinamico(Of IClase As Class)

#Region "Declaraciones"
    Private mObjeto As IClase
    Private mobjEnsamblado As Assembly
    Private mstrEnsamblado As String
    Private mstrNombreCompletoClase As String
    Private mbolEnsambladoValido As Boolean
    Private mobjTipoObjeto As Type
#End Region

#Region "Constructores"
    Public Sub New()

    End Sub

    Public Sub New(ByVal pstrRutaNombreEnsamblado As String)
        CargaEnsamblado(pstrRutaNombreEnsamblado, String.Empty)
    End Sub


    Public Sub New(ByVal pstrRutaNombreEnsamblado As String, ByVal pNombreCompletoClase As String)
        CargaEnsamblado(pstrRutaNombreEnsamblado, pNombreCompletoClase)
    End Sub
#End Region

#Region "Propiedades Públicas"
    Public Property EnsambladoValido() As Boolean
        Get
            Return mbolEnsambladoValido
        End Get
        Set(ByVal value As Boolean)
            mbolEnsambladoValido = value
        End Set
    End Property

    Public ReadOnly Property RutaNombreEnsamblado() As String
        Get
            Return mstrEnsamblado
        End Get
    End Property

    Public Property NombreCompletoClase() As String
        Get
            Return mstrNombreCompletoClase
        End Get
        Set(ByVal value As String)
            mstrNombreCompletoClase = value
        End Set
    End Property

    Public Property Objeto() As IClase
        Get
            ' Creation is lazy. While no valid type is loaded, this stays Nothing and creation is
            ' retried on every read.
            If (mObjeto Is Nothing) Then
                mObjeto = CrearNuevoObjeto()
            End If
            Return mObjeto
        End Get
        Set(ByVal value As IClase)
            mObjeto = value
        End Set
    End Property
#End Region

#Region "Métodos Públicos"
    Public Sub CargaEnsamblado(ByVal pstrEnsamblado As String)
        CargaEnsamblado(pstrEnsamblado, mstrNombreCompletoClase)
    End Sub

    Public Sub CargaEnsamblado(ByVal pstrEnsamblado As String, ByVal pstrNombreCompletoClase As String)
        ' A missing path, or Nothing, ends in an Exception before any state changes.
        If Not (pstrEnsamblado Is Nothing) AndAlso (File.Exists(pstrEnsamblado)) Then
            mstrEnsamblado = pstrEnsamblado
            mstrNombreCompletoClase = pstrNombreCompletoClase
            mobjEnsamblado = Assembly.LoadFrom(pstrEnsamblado)
            ' GetTypes throws ReflectionTypeLoadException if a type cannot be loaded. By then the
            ' path, class name and assembly are stored, but the previous type and cached object
            ' are not yet cleared.
            mobjEnsamblado.GetTypes()
            ' State is reset before searching, so a load that finds no match leaves
            ' EnsambladoValido False and no cached object.
            mbolEnsambladoValido = False
            mObjeto = Nothing
            mobjTipoObjeto = Nothing
            Dim tipoActual As Type
            For Each tipoActual In mobjEnsamblado.GetTypes()
                If Not (tipoActual.GetInterface(GetType(IClase).FullName, True) Is Nothing) Then
                    If Not (tipoActual.IsAbstract) Then
                        ' With no class name, the first matching type in GetTypes order wins.
                        ' Otherwise names compare case-insensitively after trimming: "
                        ' Welvetro.X.Proc " selects Welvetro.x.proc.
                        If (pstrNombreCompletoClase Is Nothing) OrElse (pstrNombreCompletoClase = String.Empty) Then
                            mbolEnsambladoValido = True
                            mobjTipoObjeto = tipoActual
                            Exit For
                        ElseIf (tipoActual.FullName.ToLower() = pstrNombreCompletoClase.Trim().ToLower()) Then
                            mbolEnsambladoValido = True
                            mobjTipoObjeto = tipoActual
                            Exit For
                        End If
                    End If
                End If
            Next
        Else
            Throw New Exception("No se puede acceder a la ruta " + pstrEnsamblado)
        End If
    End Sub



    Public Function CrearNuevoObjeto() As IClase
        If EnsambladoValido Then
            Return CType(Activator.CreateInstance(mobjTipoObjeto), IClase)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Looks up another type by name in the loaded assembly without touching the recorded type or
    ''' the cache. It returns Nothing when no valid load happened or no type matches. The name must
    ''' not be Nothing.
    ''' </summary>
    Public Function CrearNuevoObjeto(ByVal pNombreCompletoClase As String) As IClase
        If EnsambladoValido Then
            Dim tipoActual As Type
            For Each tipoActual In mobjEnsamblado.GetTypes()
                If Not (tipoActual.GetInterface(GetType(IClase).FullName, True) Is Nothing) Then
                    If Not (tipoActual.IsAbstract) AndAlso (tipoActual.FullName.ToLower() = pNombreCompletoClase.Trim().ToLower()) Then
                        Return CType(Activator.CreateInstance(tipoActual), IClase)
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function
#End Region


End Class

Public Class ObjetoDinamicoProceso
    Inherits ObjetoDinamico(Of Procesos.IProceso)

End Class
End Namespace
