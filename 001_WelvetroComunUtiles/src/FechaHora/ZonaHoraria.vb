' Returns the current time as UTC or local time, chosen by one shared Zona setting, so changing
' Zona changes what every later call to Now returns.
Option Strict On
Option Explicit On

Namespace FechaHora

<Serializable()> _
Public Class ZonaHoraria

#Region "VARIABLES PRIVADAS"
    Private Shared meZona As System.DateTimeKind
#End Region

#Region "PROPIEDADES"
    Public Shared Property Zona() As System.DateTimeKind
        Get
            Return meZona
        End Get
        Set(ByVal Value As System.DateTimeKind)
            meZona = Value
        End Set
    End Property
#End Region

#Region "CONSTRUCTORES"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "METODOS PUBLICOS"
    Public Shared Function Now() As System.DateTime
        ' Only Utc selects UTC; Local and the field's default, Unspecified, both give local time.
        If Zona = DateTimeKind.Utc Then
            Return DateTime.UtcNow
        Else
            Return DateTime.Now
        End If

    End Function
#End Region

End Class

End Namespace
