Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Threading
Imports Welvetro.Comun.Utiles
Imports Welvetro.Comun.Utiles.Sort

''' <summary>
''' Conversiones, validaciones, errores, registros de datos, procesos, hora y ordenación.
''' </summary>
Public Class PruebasConversiones

    ''' <summary>
    ''' Runs the action under a temporary thread culture and puts the previous culture back in the
    ''' Finally block. Because of that, a failing assertion inside the action cannot leave later
    ''' code on this thread parsing or formatting with the wrong culture. If the culture name is not
    ''' accepted, the constructor throws before the assignment, so the culture stays unchanged.
    ''' </summary>
    Private Shared Sub EnCultura(ByVal pstrCultura As String, ByVal pAccion As Action)
        Dim objAnterior As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo(pstrCultura)
        Try
            pAccion()
        Finally
            Thread.CurrentThread.CurrentCulture = objAnterior
        End Try
    End Sub

    <Fact>
    Public Sub TextoYObjetosAValoresYDeVueltaATexto()
        ' Spanish culture uses a comma for decimals and a period for groups. So "1234,5" parses to
        ' 1234.5 and formats back as "1.234,50" with two decimals. The padded " 42 " checks that
        ' surrounding spaces are tolerated.
        EnCultura("es-ES", Sub()
                               Assert.Equal(42, ConversorHelper.StringToInt(" 42 "))
                               Assert.Equal(1234.5D, ConversorHelper.StringToDecimal("1234,5"))
                               ' The object overload is given text, not a boxed integer, so this
                               ' checks its handling of string input.
                               Assert.Equal(7, ConversorHelper.ObjectToInt(7.ToString()))
                               ' The accented "Sí" counts as true, in line with the boolean rules
                               ' listed in the next test.
                               Assert.True(ConversorHelper.ObjectToBoolean("Sí"))
                               Assert.Equal("1.234,50", ConversorHelper.StringDecimalToStringFormateado("1234,5"))
                               Assert.Equal("Verdadero", ConversorHelper.BooleanToString(True, ETipoBoleano.VerdaderoFalso))
                               Assert.Equal("12", ConversorHelper.IntNullableToString(12))
                           End Sub)
    End Sub

    <Fact>
    Public Sub Conversiones_TextoNoValidoCeroYNulos()
        ' Text that cannot be parsed gives 0 rather than an exception. "300" also gives 0 because
        ' it is outside the Byte range of 0 to 255.
        Assert.Equal(0, ConversorHelper.StringToInt("abc"))
        Assert.Equal(0, ConversorHelper.StringToByte("300"))
        ' A Nothing string becomes Date.MinValue instead of throwing.
        Assert.Equal(Date.MinValue, ConversorHelper.StringToDateTime(Nothing))
        ' The second argument decides whether zero is a valid value. With False, "0" becomes
        ' Nothing; with True, it is kept as 0.
        Assert.Null(ConversorHelper.StringToIntNullable("0", False))
        Assert.Equal(0, ConversorHelper.StringToIntNullable("0", True))
        ' The nullable variant returns Nothing for unparsable text where the plain variants return
        ' 0.
        Assert.Null(ConversorHelper.StringToDecimalNullable("x"))
        ' Booleanos: True/False en cualquier caja, SI, SÍ o 1; lo demás es False
        Assert.True(ConversorHelper.StringToBoolean("TRUE"))
        ' "1" counts as true, but English "yes" does not.
        Assert.True(ConversorHelper.StringToBoolean("1"))
        Assert.False(ConversorHelper.StringToBoolean("yes"))
        ' Not every non-zero integer is true: 2 maps to False.
        Assert.False(ConversorHelper.IntToBoolean(2))
        ' Sin nulos: vacío en lugar de Nothing; cero no válido: vacío
        Assert.Null(ConversorHelper.IntNullableToString(Nothing))
        ' The True flag asks for an empty string in place of Nothing.
        Assert.Equal("", ConversorHelper.IntNullableToString(Nothing, True))
        ' With the default arguments, a zero decimal formats as an empty string.
        Assert.Equal("", ConversorHelper.StringDecimalToStringFormateado("0"))
        ' With both flags False, zero gives Nothing instead of the empty string the defaults
        ' produce.
        Assert.Null(ConversorHelper.StringDecimalToStringFormateado("0", False, False))
        ' With zero accepted and three decimals requested, zero keeps its digits and takes the
        ' Spanish decimal comma, giving "0,000".
        EnCultura("es-ES", Sub() Assert.Equal("0,000", ConversorHelper.StringDecimalToStringFormateado("0", True, True, 3)))
        Assert.Equal("No", ConversorHelper.BooleanToString(False, ETipoBoleano.SiNo))
        ' ObjectToString with True turns Nothing into an empty string, like the nullable integer
        ' overload above.
        Assert.Equal("", ConversorHelper.ObjectToString(Nothing, True))
    End Sub

    <Fact>
    Public Sub Base64EnLaPaginaDeCodigosIndicada()
        ' The bytes are produced in ISO-8859-15, which has a code for the euro sign. Decoding with
        ' no code page named gives back the original text, so the default decodes that byte as the
        ' euro sign.
        Dim strBase64 As String = Convert.ToBase64String(Encoding.GetEncoding("ISO-8859-15").GetBytes("Año €"))
        Assert.Equal("Año €", ConversorHelper.StringToEncodingString(strBase64))
        ' Under ISO-8859-1 the same byte is the currency sign ¤, which is why naming the code page
        ' changes the result.
        Assert.Equal("Año ¤", ConversorHelper.StringToEncodingString(strBase64, "ISO-8859-1"))
        ' "&nbsp;" gives Nothing rather than an error. Other text that is not Base64 raises
        ' FormatException.
        Assert.Null(ConversorHelper.StringToEncodingString("&nbsp;"))
        Assert.Throws(Of FormatException)(Function() ConversorHelper.StringToEncodingString("no es base64!"))
    End Sub

    <Fact>
    Public Sub FlujosBytesYTexto()
        ' ASCII text read from a stream at position 0. A Nothing stream gives Nothing instead of
        ' throwing.
        Assert.Equal("hola", ConversorHelper.StreamToString(New MemoryStream(Encoding.UTF8.GetBytes("hola"))))
        Assert.Null(ConversorHelper.StreamToString(Nothing))
        Assert.Equal(New Byte() {1, 2}, ConversorHelper.MemoryStreamToByteArray(New MemoryStream(New Byte() {1, 2})))
        ' The position is moved into the middle before reading. This shows MemoryStreamToString
        ' returns the whole content, not only what lies after the current position.
        Dim objFlujo As MemoryStream = Funciones.StringToMemoryStream("texto")
        objFlujo.Position = 3
        Assert.Equal("texto", Funciones.MemoryStreamToString(objFlujo))
        ' A UTF-8 round trip keeps the non-ASCII ñ, which takes two bytes in that encoding.
        Assert.Equal("ñ", Funciones.ArrayBytesToString(Funciones.StringToArrayBytes("ñ", EEncoding.UTF8), EEncoding.UTF8))
        ' Big-endian UTF-16 writes the high byte first, so "A" (code 65) becomes 0 followed by 65.
        Assert.Equal(New Byte() {0, 65}, Funciones.StringToArrayBytes("A", EEncoding.BIGENDIANUNICODE))
        ' As with the memory stream above, all three bytes come back even though the position is
        ' left at 2. The result does not depend on where the caller left the stream.
        Dim objParcial As New MemoryStream(New Byte() {5, 6, 7})
        objParcial.Position = 2
        Assert.Equal(New Byte() {5, 6, 7}, Funciones.StreamToArrayBytes(objParcial))
        Dim strFichero As String = Path.Combine(CarpetaTemporal(), "f.bin")
        File.WriteAllBytes(strFichero, New Byte() {9, 8, 7})
        ' FileMode.Open needs the file written just above. The Using releases the handle even if
        ' the assertion fails.
        Using objFichero As New FileStream(strFichero, FileMode.Open)
            Assert.Equal(New Byte() {9, 8, 7}, Funciones.FileStreamToMemoryStream(objFichero).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' Two properties and a public field. The table conversions turn only the properties into
    ''' columns, while the sort test uses the field Campo as a marker to read the resulting order.
    ''' </summary>
    Public Class Producto
        Public Property Nombre As String
        ''' <summary>
        ''' Nullable so that the table conversion can be seen mapping a missing value: the column
        ''' type stays Decimal and the empty cell holds DBNull.
        ''' </summary>
        Public Property Precio As Decimal?
        Public Campo As Integer
    End Class

    ''' <summary>
    ''' An empty subclass of DataTable, used to show that ObjectToDataView also accepts derived
    ''' table types.
    ''' </summary>
    Private Class TablaTipada
        Inherits DataTable
    End Class

    <Fact>
    Public Sub ListasATablaYVistaYEnterosATexto()
        Dim lst As New List(Of Producto) From {New Producto With {.Nombre = "a", .Precio = 2D}, New Producto With {.Nombre = "b"}}
        Dim objTabla As DataTable = ConversorHelper.ListToDataTable(lst)
        ' Only properties become columns: the public field Campo is left out, and the columns
        ' appear in the order the properties are declared here.
        Assert.Equal({"Nombre", "Precio"}, objTabla.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal(GetType(Decimal), objTabla.Columns("Precio").DataType)
        Assert.Equal(DBNull.Value, objTabla.Rows(1)("Precio"))
        Assert.Equal(2, ConversorHelper.ListToDataView(lst).Count)
        ' An empty list gives Nothing rather than an empty view.
        Assert.Null(ConversorHelper.ListToDataView(New List(Of Producto)))
        ' A list of integers still gets one column, named Value, instead of columns taken from
        ' properties.
        Assert.Equal("Value", ConversorHelper.ListToDataTable(New List(Of Integer) From {1}).Columns(0).ColumnName)
        Dim objDatos As New DataSet
        objDatos.Tables.Add(objTabla)
        ' For a DataSet holding one table, the view is built on that same table instance, not on a
        ' copy.
        Assert.Same(objTabla, ConversorHelper.ObjectToDataView(objDatos).Table)
        ' Objects that are neither a table nor a data set give Nothing.
        Assert.Null(ConversorHelper.ObjectToDataView(New List(Of Integer)))
        ' Una tabla tipada deriva de DataTable
        Assert.NotNull(ConversorHelper.ObjectToDataView(New TablaTipada))
        Assert.Equal("4,7,8", ConversorHelper.ListIntToString(New List(Of Integer) From {4, 7, 8}))
        ' Spaces after commas are tolerated. The text ListIntToString produces, which has no
        ' spaces, parses back to the same list.
        Assert.Equal({4, 7, 8}, ConversorHelper.StringToListInt("4, 7,8").ToArray())
        Assert.Equal({4}, ConversorHelper.StringToListInt(ConversorHelper.ListIntToString(New List(Of Integer) From {4})).ToArray())
        ' An empty item between two commas is not skipped; the whole parse fails with
        ' FormatException.
        Assert.Throws(Of FormatException)(Function() ConversorHelper.StringToListInt("4,,7"))
    End Sub

    <Fact>
    Public Sub NumerosYFechas()
        ' A sign and a period decimal are accepted but a comma decimal is not. The object overload
        ' also accepts exponent notation.
        Assert.True(ConversorHelper.IsNumeric("-12.5"))
        Assert.False(ConversorHelper.IsNumeric("12,5"))
        Assert.True(ConversorHelper.IsNumeric(CObj("1e3")))
        ' IsNumeric2 judges the value itself: a Date is not numeric, while a Boolean is.
        Assert.False(ConversorHelper.IsNumeric2(Date.Now))
        Assert.True(ConversorHelper.IsNumeric2(True))
        ' Day 32 is rejected. Both day-first text with slashes and year-first text with dashes are
        ' accepted.
        Assert.True(ConversorHelper.IsDateTime("31/12/2020"))
        Assert.False(ConversorHelper.IsDateTime("32/12/2020"))
        Assert.True(ConversorHelper.IsDateTime(CObj("2020-12-31")))
        ' IsDateTime2 also judges the value: the integer 5 is not a date, a Date value is.
        Assert.False(ConversorHelper.IsDateTime2(5))
        Assert.True(ConversorHelper.IsDateTime2(Date.Now))
        ' Under the Spanish culture the day comes first, so a month of 13 makes the text invalid.
        EnCultura("es-ES", Sub()
                               Assert.True(Funciones.IsDate("31/12/2020"))
                               Assert.False(Funciones.IsDate("31/13/2020"))
                           End Sub)
    End Sub

    <Fact>
    Public Sub ValidadoresDeDatosEspañoles()
        Assert.True(ExpresionesRegularesHelper.ValidarEmail("ana.perez@correo.es"))
        ' A domain part without a dot is rejected.
        Assert.False(ExpresionesRegularesHelper.ValidarEmail("ana@correo"))
        ' An area code in parentheses with a dash passes. A shorter number split by a space fails.
        Assert.True(ExpresionesRegularesHelper.ValidarTelefono("(91)555-1234"))
        Assert.False(ExpresionesRegularesHelper.ValidarTelefono("91 555"))
        ' A postal code needs five digits; four are not enough.
        Assert.True(ExpresionesRegularesHelper.ValidarCodigoPostal("28001"))
        Assert.False(ExpresionesRegularesHelper.ValidarCodigoPostal("2800"))
        ' The length limit is inclusive: three characters pass a limit of 3, four fail.
        Assert.True(ExpresionesRegularesHelper.ValidarLongitudTexto("abc", 3))
        Assert.False(ExpresionesRegularesHelper.ValidarLongitudTexto("abcd", 3))
        ' The calendar is checked, not just the shape: a 31st of February fails. Text before the
        ' date also fails, so the whole string must be the date.
        Assert.True(ExpresionesRegularesHelper.ValidarFecha("01/02/2020"))
        Assert.False(ExpresionesRegularesHelper.ValidarFecha("31/02/2020"))
        Assert.False(ExpresionesRegularesHelper.ValidarFecha("el 01/02/2020"))
        ' A seven-digit number is padded to eight with a leading zero and the letter is
        ' upper-cased. An NIE starting with X comes back unchanged.
        Assert.Equal("01234567Z", ExpresionesRegularesHelper.NormalizarNif("1234567z"))
        Assert.Equal("X1234567L", ExpresionesRegularesHelper.NormalizarNif("X1234567L"))
        ' The control letter is compared without regard to case, and a wrong letter makes the
        ' check fail.
        Assert.True(ExpresionesRegularesHelper.ValidarNif("12345678Z"))
        Assert.True(ExpresionesRegularesHelper.ValidarNif("12345678z"))
        Assert.False(ExpresionesRegularesHelper.ValidarNif("12345678A"))
        ' NIE: la X vale 0, la Y 1 y la Z 2
        Assert.True(ExpresionesRegularesHelper.ValidarNif("Y1234567X"))
        Assert.True(ExpresionesRegularesHelper.ValidarNif("Z1234567R"))
        ' Text too short to be an NIF throws, whereas a wrong control letter only returns False.
        Assert.Throws(Of Exception)(Function() ExpresionesRegularesHelper.ValidarNif("1234Z"))
        ' Changing only the final control digit makes the CIF invalid.
        Assert.True(ExpresionesRegularesHelper.ValidarCif("B12345674"))
        Assert.False(ExpresionesRegularesHelper.ValidarCif("B12345675"))
        Assert.True(ExpresionesRegularesHelper.ValidarCif("A58818501"))
        ' Control con letra, como el de los organismos públicos
        Assert.True(ExpresionesRegularesHelper.ValidarCif("Q2826000H"))
        ' When the control is a letter, a different letter fails just as a wrong digit does.
        Assert.False(ExpresionesRegularesHelper.ValidarCif("Q2826000G"))
        ' A short CIF returns False instead of throwing, unlike ValidarNif with short text.
        Assert.False(ExpresionesRegularesHelper.ValidarCif("B12"))
        ' Accented letters count as letters, a hyphen does not.
        Assert.True(ExpresionesRegularesHelper.SoloLetrasNumeros("Año2020"))
        Assert.False(ExpresionesRegularesHelper.SoloLetrasNumeros("a-b"))
    End Sub

    <Fact>
    Public Sub TextoDeExcepcionesAnidadas()
        ' Three levels of inner exceptions, so the helpers can be seen walking the whole chain.
        Dim ex As New InvalidOperationException("externa", New ArgumentException("media", New IOException("interna")))
        Dim nl As String = Environment.NewLine
        ' Each message, outermost first, is followed by ". " and a new line, including the last
        ' one.
        Assert.Equal("externa. " & nl & "media. " & nl & "interna. " & nl, Funciones.ObtenerErroresAnidados(ex))
        ' Every level is labelled with its message and type down to the innermost exception. A
        ' Nothing exception gives Nothing.
        Dim strFormato As String = Funciones.FormatearError(ex)
        Assert.Contains("MENSAJE: externa", strFormato)
        Assert.Contains("MENSAJE: interna", strFormato)
        Assert.Contains("TIPO: System.IO.IOException", strFormato)
        Assert.Null(Funciones.FormatearError(Nothing))
    End Sub

    <Fact>
    Public Sub ValoresDeRegistrosDeDatos()
        Dim objTabla As New DataTable
        objTabla.Columns.Add("Nombre", GetType(String))
        objTabla.Columns.Add("Foto", GetType(Byte()))
        objTabla.Rows.Add("a", New Byte() {1, 2, 3})
        ' The second row is entirely DBNull, to check that null database values come back as
        ' Nothing.
        objTabla.Rows.Add(DBNull.Value, DBNull.Value)
        Assert.Equal("a", Funciones.Convierte(objTabla.Rows(0), "Nombre"))
        Assert.Null(Funciones.Convierte(objTabla.Rows(1), "Nombre"))
        Assert.Null(Funciones.ObtieneValor(DBNull.Value))
        Dim objGuid As Guid = Guid.NewGuid()
        ' A SqlGuid is unwrapped to a plain Guid, and its Null value gives Nothing.
        Assert.Equal(objGuid, Funciones.Convierte(New SqlTypes.SqlGuid(objGuid)))
        Assert.Null(Funciones.Convierte(SqlTypes.SqlGuid.Null))
        ' The same conversions through a reader, row by row. The cast selects the IDataRecord
        ' overload of Convierte rather than the DataRow one.
        Using objLector As DataTableReader = objTabla.CreateDataReader()
            objLector.Read()
            Assert.Equal("a", Funciones.Convierte(CType(objLector, IDataRecord), "Nombre"))
            ' ConvierteImage returns something whose ToArray yields the stored bytes, and Nothing
            ' for a DBNull cell.
            Assert.Equal(New Byte() {1, 2, 3}, Funciones.ConvierteImage(objLector, "Foto").ToArray())
            objLector.Read()
            Assert.Null(Funciones.Convierte(CType(objLector, IDataRecord), "Nombre"))
            Assert.Null(Funciones.ConvierteImage(objLector, "Foto"))
        End Using
    End Sub

    <Fact>
    Public Sub EjecutarFichero_ConYSinResultado()
        Dim strCarpeta As String = CarpetaTemporal()
        Dim strResultado As String = String.Empty
        ' The last argument receives the process's standard output. The trailing line feed from
        ' echo is kept, so the output is not trimmed.
        Funciones.EjecutarFichero("sh", "-c ""echo hola""", ProcessWindowStyle.Normal, False, strResultado)
        Assert.Equal("hola" & vbLf, strResultado)
        ' Sin leer la salida, un programa que escribe mucho no se queda bloqueado
        Dim strHecho As String = Path.Combine(strCarpeta, "hecho")
        ' seq writes many lines and the marker is touched only after it finishes. Finding the
        ' marker shows the child ran to completion even though nobody read its output.
        Funciones.EjecutarFichero("sh", "-c ""seq 1 200000; touch " & strHecho & """")
        Assert.True(Espera(Function() File.Exists(strHecho), 20))
        ' El shell del sistema se usa cuando se pide
        Dim strFichero As String = Path.Combine(strCarpeta, "shell.sh")
        ' A script that creates a marker next to itself. chmod makes it executable so it can be
        ' started directly.
        File.WriteAllText(strFichero, "#!/bin/sh" & vbLf & "touch " & strFichero & ".ok" & vbLf)
        Process.Start("chmod", "+x " & strFichero).WaitForExit()
        ' True asks for the system shell. With no result variable, the test does not assume the
        ' call waits, so it polls for the marker.
        Funciones.EjecutarFichero(strFichero, Nothing, ProcessWindowStyle.Normal, True, Nothing)
        Assert.True(Espera(Function() File.Exists(strFichero & ".ok"), 20))
        ' Con el shell del sistema y pidiendo el resultado, espera a que termine
        File.Delete(strFichero & ".ok")
        strResultado = String.Empty
        Funciones.EjecutarFichero(strFichero, Nothing, ProcessWindowStyle.Normal, True, strResultado)
        Assert.True(File.Exists(strFichero & ".ok"))
        ' Starting a missing file raises Win32Exception, and the call does not catch it, so it
        ' reaches the caller.
        Assert.Throws(Of ComponentModel.Win32Exception)(Sub() Funciones.EjecutarFichero(Path.Combine(strCarpeta, "noexiste")))
    End Sub

    <Fact>
    Public Sub RelojEnLaZonaConfigurada()
        ' Zona is shared state. Utc makes Now track Date.UtcNow and Local makes it track Date.Now;
        ' the five-second window covers the time that passes between the calls.
        FechaHora.ZonaHoraria.Zona = DateTimeKind.Utc
        Assert.InRange(FechaHora.ZonaHoraria.Now(), Date.UtcNow.AddSeconds(-5), Date.UtcNow.AddSeconds(5))
        FechaHora.ZonaHoraria.Zona = DateTimeKind.Local
        Assert.InRange(FechaHora.ZonaHoraria.Now(), Date.Now.AddSeconds(-5), Date.Now.AddSeconds(5))
        ' The local format's short date pattern is day, month, then a four-digit year.
        Assert.Equal("dd/MM/yyyy", Funciones.FormatoFechaLocal().ShortDatePattern)
    End Sub

    <Fact>
    Public Sub OrdenarPorPropiedadesConElComparador()
        ' Campo numbers each item so the order after sorting can be read off as a sequence.
        Dim lst As New List(Of Producto) From {
            New Producto With {.Nombre = "b", .Precio = 1D, .Campo = 1},
            New Producto With {.Nombre = "a", .Precio = Nothing, .Campo = 2},
            New Producto With {.Nombre = "a", .Precio = 5D, .Campo = 3},
            New Producto With {.Nombre = "c", .Precio = 5D, .Campo = 4}}
        ' Nombre ascending, then Precio with True, which the result shows to be descending. The
        ' two "a" items put price 5 before Nothing, giving 3, 2, 1, 4, so Nothing ranks below any
        ' price.
        lst.Sort(New ComparadorPropiedades(Of Producto)(New SortProperty("Nombre"), New SortProperty("Precio", True)))
        Assert.Equal({3, 2, 1, 4}, lst.Select(Function(p) p.Campo).ToArray())
        ' Precio ascending puts Nothing first (2), then price 1 (1). The two items priced 5 are
        ' then ordered by Campo descending, 4 before 3.
        lst.Sort(New ComparadorPropiedades(Of Producto)(New SortProperty("Precio"), New SortProperty("Campo", True)))
        Assert.Equal({2, 1, 4, 3}, lst.Select(Function(p) p.Campo).ToArray())
        Dim lstEnteros As New List(Of Integer) From {3, 1, 2}
        ' With no properties given, Integer items are compared by their own value.
        lstEnteros.Sort(New ComparadorPropiedades(Of Integer)())
        Assert.Equal({1, 2, 3}, lstEnteros.ToArray())
        ' An unknown property name is rejected when the comparer is built, not later while
        ' sorting.
        Assert.Throws(Of ArgumentException)(Function() New ComparadorPropiedades(Of Producto)(New SortProperty("NoExiste")))
        ' A class with no sort properties is not supported, unlike Integer above.
        Assert.Throws(Of NotSupportedException)(Function() New ComparadorPropiedades(Of Producto)())
        ' SortProperty itself rejects an empty property name.
        Assert.Throws(Of ArgumentException)(Function() New SortProperty(""))
    End Sub

End Class
