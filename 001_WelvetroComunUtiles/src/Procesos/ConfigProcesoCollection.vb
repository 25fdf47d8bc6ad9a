' Serializable list of ConfigProceso whose ToString returns the list converted by a
' SerializaDinamico created on each call, instead of the type name.
Imports Welvetro.Comun.Utiles.Xml
Imports System.Configuration

Namespace Procesos
<Serializable(), SettingsSerializeAs(SettingsSerializeAs.Xml)> _
Public Class ConfigProcesoCollection
    Inherits List(Of ConfigProceso)
    Public Sub New()
    End Sub
    Public Overrides Function ToString() As String
        Dim serializaDinamico As New SerializaDinamico(Of ConfigProcesoCollection)
        Return serializaDinamico.SerializaXML(Me)
    End Function
End Class
End Namespace
