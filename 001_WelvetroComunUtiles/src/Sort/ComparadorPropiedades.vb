Namespace Sort
  ''' <summary>
  ''' Compara objetos por una lista de propiedades o campos (SortProperty), una tras otra. Los valores
  ''' Nothing van primero; Descendente invierte el sentido. Sin propiedades compara los propios objetos.
  ''' </summary>
  Public Class ComparadorPropiedades(Of T)
    Implements IComparer(Of T)

    Private mobjPropiedades() As SortProperty
    Private mobjComparadores() As IComparer

    Public Sub New(ByVal ParamArray pobjPropiedades() As SortProperty)
      If pobjPropiedades Is Nothing Then pobjPropiedades = New SortProperty() {}
      SortProperty.BindSortProperties(pobjPropiedades, GetType(T))
      mobjPropiedades = pobjPropiedades
      ReDim mobjComparadores(pobjPropiedades.Length - 1)
      For lint As Integer = 0 To pobjPropiedades.Length - 1
        ' Comparer(Of tipo).Default usa IComparable(Of tipo) o IComparable, y pone Nothing primero.
        mobjComparadores(lint) = CType(GetType(Comparer(Of )).MakeGenericType(pobjPropiedades(lint).Tipo).GetProperty("Default").GetValue(Nothing, Nothing), IComparer)
      Next
    End Sub

    Public Function Compare(ByVal x As T, ByVal y As T) As Integer Implements IComparer(Of T).Compare
      If mobjPropiedades.Length = 0 Then Return Comparer(Of T).Default.Compare(x, y)
      For lint As Integer = 0 To mobjPropiedades.Length - 1
        Dim lintResultado As Integer = mobjComparadores(lint).Compare(Valor(mobjPropiedades(lint), x), Valor(mobjPropiedades(lint), y))
        If lintResultado <> 0 Then Return If(mobjPropiedades(lint).Descendente, -lintResultado, lintResultado)
      Next
      Return 0
    End Function

    Private Shared Function Valor(ByVal pobjPropiedad As SortProperty, ByVal pobjElemento As T) As Object
      If pobjElemento Is Nothing Then Return Nothing
      If pobjPropiedad.Metodo IsNot Nothing Then Return pobjPropiedad.Metodo.Invoke(pobjElemento, Nothing)
      Return pobjPropiedad.Campo.GetValue(pobjElemento)
    End Function

  End Class
End Namespace
