Option Strict On
Option Explicit On

#Region " Imports "
Imports System

Imports System.ApplicationException
Imports System.Threading
Imports System.Diagnostics
#End Region

#Region " Espacio de Nombres "
Namespace Log
#End Region
#Region " TRAZAS "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Clase serializable para el soporte de establecimiento del Log de trazas
    '''     de una aplicación.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    <Serializable(), System.CLSCompliant(True)> Public Class Traza

#Region " Constructores "

        Public Sub New()
            MyClass.New(String.Empty)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Constructor de la Clase de Traza.
        ''' </summary>
        ''' <param name="pstrAplicacionLog">
        ''' Cadena que define el nombre del Switch de Trazado. Si es una cadena vacía
        ''' asumirá el nombre por defecto establecido por Microsoft: 
        ''' <code>DefaultSwitch</code>
        ''' </param>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Sub New(ByVal pstrAplicacionLog As String)
            ' An empty name falls back to "DefaultSwitch". The switch takes its level from the
            ' application's configuration under that name.
            If pstrAplicacionLog <> String.Empty Then
                objNivelLog = New System.Diagnostics.TraceSwitch(pstrAplicacionLog, "Aplicación Total")
            Else
                objNivelLog = New System.Diagnostics.TraceSwitch("DefaultSwitch", "Aplicación Total")
            End If
        End Sub
#End Region

#Region " PROPIEDADES "
        Public objNivelLog As System.Diagnostics.TraceSwitch

        ''' <summary>
        ''' Changes the level of this instance's switch only.
        ''' </summary>
        Public Property NivelLog() As TraceLevel
            Get
                Return objNivelLog.Level
            End Get
            Set(ByVal Value As TraceLevel)
                objNivelLog.Level = Value
            End Set
        End Property

#End Region

#Region " DATOS MIEMBRO "

        ''' <summary>
        ''' Shared, so every Traza instance serializes its writes through this one lock, waiting up
        ''' to 10000 ms for it.
        ''' </summary>
        Private Shared mobjBloq As New ReaderWriterLock()
        Private mstrAplicacionLog As String

#End Region

#Region " MÉTODOS "
        Public Sub Escribe(ByVal pstrMensaje As String, ByVal pLevelMensaje As TraceLevel)
            Escribe(pstrMensaje, pLevelMensaje, String.Empty)
        End Sub

        ''' <summary>
        ''' Writes only when the message level is at or below the switch level. With Warning (2),
        ''' Error (1) and Warning pass, while Info (3) and Verbose (4) are dropped. The category is
        ''' the level name joined to pstrCategoria with no separator, so "Error" and "DB" give
        ''' "ErrorDB".
        ''' </summary>
        Public Sub Escribe(ByVal pstrMensaje As String, ByVal pLevelMensaje As TraceLevel, ByVal pstrCategoria As String)
            Dim strAux As String

            ' Errors raised while formatting or writing are caught here and not passed to the
            ' caller.
            Try

                'Bloqueamos el obtejo para su acceso sin interburpciones.
                mobjBloq.AcquireWriterLock(10000)

                'Preparamos la cadena de salida Real.
                strAux = String.Concat(DateTime.Now.ToShortDateString(), " ", DateTime.Now.ToLongTimeString(), " - ", pstrMensaje)

                'Salida a través del Objeto de trazado Trace.
                Trace.WriteLineIf((pLevelMensaje <= objNivelLog.Level), strAux, String.Concat(pLevelMensaje.ToString("G"), pstrCategoria))
                ' Flushed after every line, so listeners write the output without waiting for
                ' their buffers to fill.
                Trace.Flush()

            Catch oAppEx As System.ApplicationException

            Catch oEx As Exception

            Finally
                'Cerramos el lock sobre el objeto de trace.
                'Si no existe, lanzaría una haunt y se pondría a pensar un rato.
                If mobjBloq.IsWriterLockHeld Then mobjBloq.ReleaseWriterLock()
            End Try
        End Sub

        ''' <summary>
        ''' These helpers only fix the level. The one-argument forms pass an empty category, so the
        ''' category written is just the level name.
        ''' </summary>
        Public Sub Info(ByVal pstrMensaje As String, ByVal pstrCategoria As String)
            Escribe(pstrMensaje, TraceLevel.Info, pstrCategoria)
        End Sub

        Public Sub Info(ByVal pstrMensaje As String)
            Info(pstrMensaje, String.Empty)
        End Sub

        Public Sub [Error](ByVal pstrMensaje As String, ByVal pstrCategoria As String)
            Escribe(pstrMensaje, TraceLevel.Error, pstrCategoria)
        End Sub

        Public Sub [Error](ByVal pstrMensaje As String)
            [Error](pstrMensaje, String.Empty)
        End Sub

        Public Sub Warning(ByVal pstrMensaje As String, ByVal pstrCategoria As String)
            Escribe(pstrMensaje, TraceLevel.Warning, pstrCategoria)
        End Sub

        Public Sub Warning(ByVal pstrMensaje As String)
            Warning(pstrMensaje, String.Empty)
        End Sub

        Public Sub Verbose(ByVal pstrMensaje As String, ByVal pstrCategoria As String)
            Escribe(pstrMensaje, TraceLevel.Verbose, pstrCategoria)
        End Sub

        Public Sub Verbose(ByVal pstrMensaje As String)
            Verbose(pstrMensaje, String.Empty)
        End Sub
#End Region
    End Class

#End Region 'Clase Traza
End Namespace
