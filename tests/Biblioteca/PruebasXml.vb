Imports System.IO
Imports Welvetro.Comun.Utiles.Xml

''' <summary>
''' Objetos a XML y vuelta, y comprobaciones de XML con DTD y XSD.
''' </summary>
Public Class PruebasXml

    ''' <summary>
    ''' Marked Serializable, with public read-write properties. Cliente appears as its own element
    ''' in the produced XML.
    ''' </summary>
    <Serializable>
    Public Class Pedido
        Public Property Numero As Integer
        Public Property Cliente As String
    End Class

    ''' <summary>
    ''' Has no Serializable attribute, and Serializa returns an empty string for it instead of
    ''' throwing.
    ''' </summary>
    Public Class NoSerializable
    End Class

    <Fact>
    Public Sub ObjetosAXmlYDeVuelta()
        Dim objSerializa As New SerializaDinamico(Of Pedido)
        Dim strXml As String = objSerializa.SerializaXML(New Pedido With {.Numero = 7, .Cliente = "Ana"})
        Assert.Contains("<Cliente>Ana</Cliente>", strXml)
        Dim objPedido As Pedido = objSerializa.DesSerializaXML(strXml)
        Assert.Equal(7, objPedido.Numero)
        Dim strFichero As String = Path.Combine(CarpetaTemporal(), "pedido.xml")
        ' The file overload writes to disk, and a second call with the same path throws rather
        ' than overwriting.
        objSerializa.SerializaXML(objPedido, strFichero)
        ' The stream overload must read back the same data that the file holds.
        Assert.Equal("Ana", objSerializa.DesSerializaXML(New MemoryStream(File.ReadAllBytes(strFichero))).Cliente)
        Assert.Throws(Of XmlDocFicheroExistenteException)(Sub() objSerializa.SerializaXML(objPedido, strFichero))
        Assert.Equal(String.Empty, SerializaDinamico(Of NoSerializable).Serializa(New NoSerializable))
        ' Truncated markup raises the deserialize exception rather than returning Nothing.
        Assert.Throws(Of XmlDocDeserializarException)(Function() objSerializa.DesSerializaXML("<no"))
    End Sub

    <Fact>
    Public Sub ComprobacionesDeXml()
        Dim strCarpeta As String = CarpetaTemporal()
        ' Well-formed text gives Nothing or an empty string, while malformed text throws instead
        ' of returning a message.
        Assert.True(String.IsNullOrEmpty(XmlDoc.ValidarXML("<a><b/></a>")))
        Assert.Throws(Of XmlDocFormatoIncorrectoException)(Function() XmlDoc.ValidarXML("<a><b></a>"))
        ' DTD
        Dim strDtd As String = Path.Combine(strCarpeta, "doc.xml")
        File.WriteAllText(strDtd, "<?xml version=""1.0""?><!DOCTYPE a [<!ELEMENT a (b)><!ELEMENT b EMPTY>]><a><b/></a>")
        ' A document that fits its internal DTD gives an empty result. An undeclared <c/> gives a
        ' message, here through the stream overload.
        Assert.True(String.IsNullOrEmpty(XmlDoc.ValidarFicheroXML(strDtd)))
        File.WriteAllText(strDtd, "<?xml version=""1.0""?><!DOCTYPE a [<!ELEMENT a (b)><!ELEMENT b EMPTY>]><a><c/></a>")
        Assert.NotNull(XmlDoc.ValidarFicheroXML(New MemoryStream(File.ReadAllBytes(strDtd))))
        ' XSD con su propio espacio de nombres y sin él
        For Each strEspacio As String In {"urn:pedidos", Nothing}
            Dim strAtributo As String = If(strEspacio Is Nothing, "", " targetNamespace=""" & strEspacio & """ xmlns=""" & strEspacio & """ elementFormDefault=""qualified""")
            Dim strXsd As String = Path.Combine(strCarpeta, "pedido.xsd")
            File.WriteAllText(strXsd, "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema""" & strAtributo & "><xs:element name=""pedido""><xs:complexType><xs:sequence><xs:element name=""numero"" type=""xs:int""/></xs:sequence></xs:complexType></xs:element></xs:schema>")
            Dim strNs As String = If(strEspacio Is Nothing, "", " xmlns=""" & strEspacio & """")
            Dim strXml As String = Path.Combine(strCarpeta, "pedido.xml")
            File.WriteAllText(strXml, "<pedido" & strNs & "><numero>5</numero></pedido>")
            Assert.True(String.IsNullOrEmpty(XmlDoc.ValidarEsquema(strXml, strXsd)))
            ' "cinco" is not an xs:int, so validation returns a message rather than throwing.
            File.WriteAllText(strXml, "<pedido" & strNs & "><numero>cinco</numero></pedido>")
            Assert.NotNull(XmlDoc.ValidarEsquema(strXml, strXsd))
        Next
        ' A schema file that does not exist throws rather than returning a message.
        Assert.Throws(Of XmlDocFicheroInexistenteException)(Function() XmlDoc.ValidarEsquema(Path.Combine(strCarpeta, "pedido.xml"), Path.Combine(strCarpeta, "no.xsd")))
    End Sub

End Class
