' Describes one sort key as a member name plus a direction, and resolves it by reflection against
' a target type so the value can be read later. BindSortProperties walks an array of keys in
' place. For each name it looks for a property first and then a field, and records the member's
' type along with either the getter or the field. Assigning the resolved type checks that it is
' comparable and records whether it is Nullable(Of T). When no keys are given, the target type
' itself must be comparable.
Imports System.Reflection
Imports Welvetro.Comun.Utiles.Sort
Imports System.ComponentModel

Namespace Sort
  ''' <summary>
  ''' Almacena el nombre de una propiedad implementada a través de IComparable y el sentido de la comparación.
  ''' </summary>
  Public Structure SortProperty

    Private mstrNombre As String
    Private mbolDescendente As Boolean

#Region "Propiedades internas"
    ''' <summary>
    ''' Resolved member type; it stays Nothing until BindSortProperties binds this key.
    ''' </summary>
    Private mobjTipo As Type

    ''' <summary>
    ''' BindSortProperties fills this with the getter when a property matches the name.
    ''' </summary>
    Private mobjMetodo As MethodInfo

    ''' <summary>
    ''' BindSortProperties fills this instead of Metodo when no property matches and a field does.
    ''' </summary>
    Private mobjCampo As FieldInfo

    ''' <summary>
    ''' Set as a side effect of the Tipo setter, through the ByRef argument of IsComparable.
    ''' </summary>
    Private mbolNulable As Boolean
#End Region

    ''' <summary>
    ''' Nombre de la propiedad utilizada para la comparación.
    ''' </summary>
    Public Property Nombre As String
      Get
        Return Me.mstrNombre
      End Get
      Set(ByVal pstrNombre As String)
        If String.IsNullOrEmpty(pstrNombre) Then Throw New ArgumentException("Se debe establecer la propiedad Nombre.", pstrNombre)
        ' Names are stored trimmed, so " Edad " binds as "Edad".
        Me.mstrNombre = pstrNombre.Trim
      End Set
    End Property

    Public Property Descendente As Boolean
      Get
        Return Me.mbolDescendente
      End Get
      Set(ByVal pbolValor As Boolean)
        Me.mbolDescendente = pbolValor
      End Set
    End Property

#Region "Miembros internos"

    Friend Property Tipo As Type
      Get
        Return Me.mobjTipo
      End Get
      Private Set(value As Type)
        Me.mobjTipo = value
        ' IsComparable also writes mbolNulable through its ByRef argument, so IsNullable follows
        ' the last type assigned here.
        If Not IsComparable(value, Me.mbolNulable) Then
          Throw New NotSupportedException("El tipo """ & Convert.ToString(value.FullName) & """ de la propiedad """ & Me.Nombre & """ no implementa IComparable, IComparible<T> o es Nulable<T>.")
        End If
      End Set
    End Property

    Friend Property Metodo As MethodInfo
      Get
        Return Me.mobjMetodo
      End Get
      Private Set(value As MethodInfo)
        Me.mobjMetodo = value
      End Set
    End Property

    Friend Property Campo As FieldInfo
      Get
        Return Me.mobjCampo
      End Get
      Private Set(ByVal pobjValor As FieldInfo)
        Me.mobjCampo = pobjValor
      End Set
    End Property

    Friend ReadOnly Property IsNullable As Boolean
      Get
        Return Me.mbolNulable
      End Get
    End Property

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="pstrNombre">Nombre de la propiedad a utilizar para la comparación.</param>
    Public Sub New(ByVal pstrNombre As String)
      Me.New(pstrNombre, False)
    End Sub

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="pstrNombre">Nombre de la propiedad a utilizar para la comparación.</param>
    ''' <param name="pbolDescendente">Sentido de la comparación.
    ''' Si su valor es True, el orden es descendente; si 
    ''' su valor es False, ascendente.</param>
    Public Sub New(ByVal pstrNombre As String, ByVal pbolDescendente As Boolean)
      ' Applies the same check as the Nombre setter. The binding fields start empty and are filled
      ' only by BindSortProperties.
      If String.IsNullOrEmpty(pstrNombre) Then Throw New ArgumentException("Se debe establecer la propiedad Nombre.", pstrNombre)

      Me.mstrNombre = pstrNombre.Trim
      Me.mbolDescendente = pbolDescendente
      Me.mobjTipo = Nothing
      Me.mobjMetodo = Nothing
      Me.mobjCampo = Nothing
      Me.mbolNulable = False
    End Sub
#End Region

#Region "Metodos estaticos"
    ''' <summary>
    ''' Overload for callers that do not need the nullable flag.
    ''' </summary>
    Public Shared Function IsComparable(ByVal pobjTipo As Type) As Boolean
      Dim lbolNulable As Boolean
      Return IsComparable(pobjTipo, lbolNulable)
    End Function

    Public Shared Function IsComparable(ByVal pobjTipo As Type, ByRef pbolNulable As Boolean) As Boolean
      ' Example: Integer? is Nullable(Of Integer), a constructed generic whose definition is
      ' Nullable(Of ), so the flag is True. The open Nullable(Of ) itself is excluded by the
      ' IsGenericTypeDefinition test.
      pbolNulable = pobjTipo.IsGenericType AndAlso Not pobjTipo.IsGenericTypeDefinition AndAlso pobjTipo.GetGenericTypeDefinition() Is GetType(Nullable(Of ))

      ' A type passes if it implements IComparable, implements IComparable(Of itself), or is
      ' Nullable(Of T). String passes through IComparable, while Object fails all three tests.
      If Not GetType(IComparable).IsAssignableFrom(pobjTipo) AndAlso Not GetType(IComparable(Of )).MakeGenericType(pobjTipo).IsAssignableFrom(pobjTipo) AndAlso Not pbolNulable Then
        Return False
      End If
      Return True
    End Function

    ''' <summary>
    ''' SortProperty is a structure, so assigning to pobjPropiedadesOrden(lint) changes the array
    ''' element itself and the caller's array sees the bound values.
    ''' </summary>
    Friend Shared Sub BindSortProperties(ByVal pobjPropiedadesOrden() As SortProperty, ByVal pobjTipo As Type)
      Dim lobjPropiedad As PropertyInfo
      Dim lstrNombre As String
      Dim lobjCampo As FieldInfo
      Dim lobjFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

      If pobjPropiedadesOrden Is Nothing Then
        pobjPropiedadesOrden = New SortProperty() {}
        ' Ordenar por los elementos del tipo.
      End If
      ' With no keys, sorting uses the elements themselves, so the element type must be
      ' comparable.
      If pobjPropiedadesOrden.Length > 0 Then
        For lint As Integer = 0 To pobjPropiedadesOrden.Length - 1
          lstrNombre = pobjPropiedadesOrden(lint).Nombre
          ' Public and non-public instance members are both searched, and GetGetMethod(True) also
          ' returns a non-public getter.
          lobjPropiedad = pobjTipo.GetProperty(lstrNombre, BindingFlags.GetProperty Or lobjFlags)
          If lobjPropiedad IsNot Nothing Then
            pobjPropiedadesOrden(lint).Tipo = lobjPropiedad.PropertyType
            pobjPropiedadesOrden(lint).Metodo = lobjPropiedad.GetGetMethod(True)
          Else
            ' A field is looked up only when no property of that name exists.
            lobjCampo = pobjTipo.GetField(lstrNombre, BindingFlags.GetField Or lobjFlags)
            If lobjCampo IsNot Nothing Then
              pobjPropiedadesOrden(lint).Tipo = lobjCampo.FieldType
              pobjPropiedadesOrden(lint).Campo = lobjCampo
            Else
              Throw New ArgumentException("Ninguna propiedad publica o campo denominado """ & lstrNombre & """ fue encontrado en el tipo """ & pobjTipo.FullName & """.")
            End If
          End If
        Next
      Else
        If Not IsComparable(pobjTipo) Then
          Throw New NotSupportedException("El tipo """ & pobjTipo.FullName & """ no implementa IComparable, IComparable<T> no es Nullable<T>.")
        End If
      End If
    End Sub
#End Region

  End Structure

End Namespace
