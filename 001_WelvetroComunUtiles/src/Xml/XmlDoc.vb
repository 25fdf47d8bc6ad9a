Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Namespace Xml


    ''' <summary>
    ''' Clase extensora de la clase XmlDocument.
    ''' </summary>
    <Serializable()> _
    <CLSCompliant(True)> _
    Public Class XmlDoc
        Inherits XmlDocument

        ''' <summary>
        ''' One per thread: each public validator resets it, loads the document, and returns
        ''' whatever ValidacionRetorno appended meanwhile on the same thread.
        ''' </summary>
        <ThreadStatic()> Private Shared mstrErrorValidacion As String


        'Descripcion: Valida una cadena de texto. 
        'Entrada: Cadena a validar  
        'Salida: Vacio y controlar la excepcion, o un resultado negativo en modo string

        ''' <summary>
        ''' Metodo para validar un fichero xml
        ''' </summary>
        ''' <param name="pstrTextoXml">Parametro de tipo string con el contenido XML a validar</param>
        ''' <returns>Cadena vacia si el xml es correcto, mensaje de error en caso de que el XML no sea correcto</returns>
        ''' <remarks>
        ''' Posibles excepciones
        ''' <exception cref="Welvetro.Comun.Utiles.Xml.XmlDocFormatoIncorrectoException">Exepcion que indica que el contenido del XML es incorrecto</exception>
        ''' <exception cref="Welvetro.Comun.Utiles.Xml.XmlDocException">Excepcion que indica que se ha producido una excepcion en la clase</exception>
        ''' </remarks>
        Public Shared Function ValidarXML(ByVal pstrTextoXml As String) As String

            ' Settings stay Nothing, so CargarXML parses with LoadXml and no validation runs:
            ' well-formed text returns Nothing, malformed text raises XmlException.
            Dim objReaderConfiguracion As XmlReaderSettings = Nothing

            Try
                ' Must be cleared before loading; the handler only appends, so messages from an
                ' earlier call would otherwise be returned.
                mstrErrorValidacion = Nothing
                CargarXML(pstrTextoXml, objReaderConfiguracion)
            Catch ex As XmlException
                ' Well-formedness errors still throw even with a handler attached; only validity
                ' errors reach the handler.
                Throw New XmlDocFormatoIncorrectoException(ex)
            Catch ex As Exception
                Throw New XmlDocException(ex)
            End Try

            Return mstrErrorValidacion

        End Function

#Region "Validar xml"
        ''' <summary>
        ''' Metodo para validar un fichero xml
        ''' </summary>
        ''' <param name="pstrFicheroXml">Parametro de tipo string con la ruta del fichero XML a validar</param>
        ''' <returns>Cadena vacia si el xml es correcto, mensaje de error en caso de que el XML no sea correcto</returns>
        ''' <remarks>
        ''' Posibles excepciones
        ''' <exception cref="Welvetro.Comun.Utiles.Xml.XmlDocFormatoIncorrectoException">Exepcion que indica que el contenido del XML es incorrecto</exception>
        ''' <exception cref="Welvetro.Comun.Utiles.Xml.XmlDocException">Excepcion que indica que se ha producido una excepcion en la clase</exception>
        ''' </remarks>
        Public Shared Function ValidarFicheroXML(ByVal pstrFicheroXml As String) As String

            Dim objReaderConfiguracion As XmlReaderSettings = Nothing

            Try
                mstrErrorValidacion = Nothing
                objReaderConfiguracion = CrearCaracteristicasValidacion()
                CargarFicheroXML(pstrFicheroXml, objReaderConfiguracion)
            Catch ex As XmlException
                Throw New XmlDocFormatoIncorrectoException(ex)
            Catch ex As Exception
                Throw New XmlDocException(ex)
            End Try

            ' Nothing when the handler was never called, unlike ValidarEsquema, which returns an
            ' empty string.
            Return mstrErrorValidacion

        End Function

        ''' <summary>
        ''' Metodo para validar un fichero xml
        ''' </summary>
        ''' <param name="pobjStream">Parametro de tipo Stream con el contenido XML a validar</param>
        ''' <returns>Cadena vacia si el xml es correcto, mensaje de error en caso de que el XML no sea correcto</returns>
        ''' <remarks>
        ''' Posibles excepciones
        ''' <exception cref="Welvetro.Comun.Utiles.Xml.XmlDocFormatoIncorrectoException">Exepcion que indica que el contenido del XML es incorrecto</exception>
        ''' <exception cref="Welvetro.Comun.Utiles.Xml.XmlDocException">Excepcion que indica que se ha producido una excepcion en la clase</exception>
        ''' </remarks>
        Public Shared Function ValidarFicheroXML(ByVal pobjStream As Stream) As String

            Dim objReaderConfiguracion As XmlReaderSettings = Nothing

            Try
                mstrErrorValidacion = Nothing
                objReaderConfiguracion = CrearCaracteristicasValidacion()
                ' Reads from the stream's current position; the stream is left open for the
                ' caller.
                CargarFicheroXML(pobjStream, objReaderConfiguracion)
            Catch ex As XmlException
                Throw New XmlDocFormatoIncorrectoException(ex)
            Catch ex As Exception
                Throw New XmlDocException(ex)
            End Try

            Return mstrErrorValidacion
        End Function



#End Region
#Region "Validar esquemas"

        ''' <summary>
        ''' Metodo para validar un fichero xml con un esquema
        ''' </summary>
        ''' <param name="pstrFicheroXml">Parametro de tipo string con la ruta del fichero XML a validar</param>
        ''' <param name="pstrEsquemaXsd">Parametro de tipo string con la ruta del fichero XSD a validar</param>
        ''' <returns>Cadena vacia si el xml es correcto, mensaje de error en caso de que el XML no sea correcto</returns>
        ''' <remarks>
        ''' Posibles excepciones
        ''' <exception cref="Welvetro.Comun.Utiles.Xml.XmlDocFormatoIncorrectoException">Exepcion que indica que el contenido del XML es incorrecto</exception>
        ''' <exception cref="Welvetro.Comun.Utiles.Xml.XmlDocValorNuloException">Exepcion que indica que los valores pasados al metodo son nulos</exception>
        ''' <exception cref="Welvetro.Comun.Utiles.Xml.XmlDocFicheroInexistenteException">Exepcion que indica que el fichero XML no existe en la ruta especificada</exception>
        ''' <exception cref="Welvetro.Comun.Utiles.Xml.XmlDocValidacionEsquemaException">Exepcion que indica que se ha producido un error al validar el XML con el esquema XSD</exception>
        ''' <exception cref="Welvetro.Comun.Utiles.Xml.XmlDocException">Excepcion que indica que se ha producido una excepcion en la clase</exception>
        ''' </remarks>
        Public Shared Function ValidarEsquema(ByVal pstrFicheroXml As String, ByVal pstrEsquemaXsd As String) As String

            Dim objReaderConfiguracion As XmlReaderSettings

            Try
                mstrErrorValidacion = Nothing

                Dim colEsquemas As New XmlSchemaSet
                ' Add reads and compiles the schema now, so a missing or unreadable schema file
                ' fails here before the XML file is opened. Nothing takes the schema's own
                ' targetNamespace.
                colEsquemas.Add(Nothing, pstrEsquemaXsd)

                objReaderConfiguracion = CrearCaracteristicasValidacion(colEsquemas)

                CargarFicheroXML(pstrFicheroXml, objReaderConfiguracion)

            Catch ex As UriFormatException

                ' Catches are tried in order; the general Exception handler must stay last.
                Throw New XmlDocFormatoIncorrectoException(ex)

            Catch ex As ArgumentNullException

                Throw New XmlDocValorNuloException(ex)

            Catch ex As FileNotFoundException

                Throw New XmlDocFicheroInexistenteException(ex)

            Catch ex As XmlException

                ' Here XmlException means malformed XML or a DOCTYPE, which the schema settings
                ' leave prohibited.
                Throw New XmlDocValidacionEsquemaException(ex)

            Catch ex As Exception
                ' Anything not matched above ends here, including XmlSchemaException from a schema
                ' that fails to compile, since it does not derive from XmlException.
                Throw New XmlDocException(ex)
            End Try

            ' The handler prefixes each message with a space: errors "A" and "B" leave " A B",
            ' returned as "A B". No errors gives an empty string.
            Return If(mstrErrorValidacion, String.Empty).Trim()

        End Function
#End Region
#Region "Auxiliares"
        ''' <summary>
        ''' Metodo que crea las caracteristicas del lector XML con la validacion DTD
        ''' </summary>
        ''' <returns>Objeto con las caracteristicas del lector XML</returns>
        Private Shared Function CrearCaracteristicasValidacion() As XmlReaderSettings

            ' Used by both ValidarFicheroXML overloads; the parameterless form always means DTD
            ' validation.
            Return CrearCaracteristicasValidacion(ValidationType.DTD)

        End Function

        ''' <summary>
        ''' Metodo que crea las caracteristicas del lector XML
        ''' </summary>
        ''' <param name="penuTipoValidacion">Tipo de validacion a aplicar al lector XML</param>
        ''' <returns>Objeto con las caracteristicas del lector XML</returns>
        Private Shared Function CrearCaracteristicasValidacion( _
            ByVal penuTipoValidacion As ValidationType) As XmlReaderSettings

            Dim objResultado As XmlReaderSettings = Nothing

            Try
                objResultado = New XmlReaderSettings
                With objResultado

                    'dtd processing must be enabled to parse dtd
                    If penuTipoValidacion = ValidationType.DTD Then
                        ' DtdProcessing defaults to Prohibit, under which any DOCTYPE throws
                        ' XmlException before validation starts.
                        .DtdProcessing = DtdProcessing.Parse
                    End If

                    ' No resolver: external DTDs and entities referenced by the document are not
                    ' fetched.
                    .XmlResolver = Nothing

                    .ValidationType = penuTipoValidacion

                    ' With a handler attached, validation errors are reported to it and loading
                    ' continues instead of throwing.
                    AddHandler .ValidationEventHandler, AddressOf ValidacionRetorno

                End With
            Catch ex As Exception
                ' Rethrow keeps the original stack; wrapping happens only in the public
                ' validators.
                Throw
            End Try

            Return objResultado

        End Function

        ''' <summary>
        ''' Metodo que crea las caracteristicas del lector XML con validacion por esquemas
        ''' </summary>
        ''' <param name="pcolEsquemas">Coleccion de esquemas para validar usados en la validacion</param>
        ''' <returns>Objeto con las caracteristicas del lector XML</returns>
        Private Shared Function CrearCaracteristicasValidacion(ByVal pcolEsquemas As XmlSchemaSet) As XmlReaderSettings

            Dim objResultado As XmlReaderSettings = Nothing

            Try
                objResultado = New XmlReaderSettings
                With objResultado

                    ' DtdProcessing keeps its Prohibit default here, so a document with a DOCTYPE
                    ' fails with XmlException.
                    .ValidationType = ValidationType.Schema

                    .Schemas = pcolEsquemas

                    AddHandler .ValidationEventHandler, AddressOf ValidacionRetorno

                End With

            Catch ex As Exception
                Throw
            End Try

            Return objResultado

        End Function

        Private Shared Sub CargarXML(ByVal pstrTextoXml As String, _
                                     ByVal pobjCaracteristicas As XmlReaderSettings)

            Try

                ' The document is loaded only to make the reader parse and validate every node; it
                ' is discarded afterwards.
                Dim xmldocTemp As New XmlDocument
                ' Cleared on the document too, so the branch without settings does not resolve
                ' external references either.
                xmldocTemp.XmlResolver = Nothing

                If pobjCaracteristicas IsNot Nothing Then

                    ' The nesting disposes the reader before the stream it reads from.
                    Using memoryStream As Stream = Funciones.StringToMemoryStream(pstrTextoXml)

                        'create a validating XmlReader
                        Using xmlreaderValidador As XmlReader = XmlReader.Create(memoryStream, pobjCaracteristicas)

                            'load and validate against xmlreader
                            xmldocTemp.Load(xmlreaderValidador)

                        End Using
                    End Using
                Else

                    ' Without settings only well-formedness is checked and the handler is never
                    ' called.
                    xmldocTemp.LoadXml(pstrTextoXml)

                End If


            Catch ex As XmlException
                Throw
            Catch ex As Exception
                Throw
            End Try

        End Sub

        Private Shared Sub CargarFicheroXML(ByVal pstrFicheroXML As String, _
                                     ByVal pobjCaracteristicas As XmlReaderSettings)

            Try

                Dim xmldocTemp As New XmlDocument
                xmldocTemp.XmlResolver = Nothing

                If pobjCaracteristicas IsNot Nothing Then

                    'create a validating XmlReader
                    Using xmlreaderValidador As XmlReader = XmlReader.Create(pstrFicheroXML, pobjCaracteristicas)

                        'load and validate against xmlreader
                        xmldocTemp.Load(xmlreaderValidador)

                    End Using
                Else

                    ' Load(String) treats the argument as a path or URL, not as XML text.
                    xmldocTemp.Load(pstrFicheroXML)

                End If


            Catch ex As XmlException
                Throw
            Catch ex As Exception
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' The caller keeps ownership of the stream: CloseInput is False by default, so disposing
        ''' the reader leaves it open.
        ''' </summary>
        Private Shared Sub CargarFicheroXML(ByVal pobjStream As Stream, _
                                     ByVal pobjCaracteristicas As XmlReaderSettings)

            Try

                Dim xmldocTemp As New XmlDocument
                xmldocTemp.XmlResolver = Nothing

                If pobjCaracteristicas IsNot Nothing Then

                    'create a validating xmlreader

                    Using xmlreaderValidador As XmlReader = XmlReader.Create(pobjStream, pobjCaracteristicas)

                        'load and validate against xmlreader
                        xmldocTemp.Load(xmlreaderValidador)


                    End Using
                Else

                    ' Without settings the document reads the stream directly; the stream is not
                    ' disposed here.
                    xmldocTemp.Load(pobjStream)

                End If


            Catch ex As XmlException
                Throw
            Catch ex As Exception
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Esta funcion se llama para cuando se produce un retorno de valor en la validacion del XML
        ''' </summary>
        ''' <param name="sender">Objeto asociado a la llamada a la funcion</param>
        ''' <param name="e">Argumentos de la llamada a la funcion</param>
        Private Shared Sub ValidacionRetorno(ByVal sender As Object, _
                                              ByVal e As System.Xml.Schema.ValidationEventArgs)
            ' Concatenation treats the initial Nothing as empty, so the first message also starts
            ' with a space.
            mstrErrorValidacion += " " + e.Message
        End Sub

#End Region


    End Class
End Namespace
