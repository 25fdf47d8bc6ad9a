' Converts objects of a class with a public parameterless constructor to and from XML through
' XmlSerializer, writing to a string or a new file and reading from a string or a MemoryStream.
' The instance methods only forward to the shared ones, so either form gives the same result.
' Every shared method first checks that the type carries the Serializable attribute; the string
' and stream paths then quietly return an empty string or Nothing, while writing to a file throws.
' Serializer failures are rethrown as this namespace's XML exception types.
Imports System.Xml.Serialization
Imports System.IO

Namespace Xml
    <Serializable()> _
    Public Class SerializaDinamico(Of IClase As {Class, New})

        Public Function SerializaXML(ByVal pobjeto As IClase) As String
            Return SerializaDinamico(Of IClase).Serializa(pobjeto)
        End Function

        Public Sub SerializaXML(ByVal pobjeto As IClase, ByVal pstrFichero As String)
            SerializaDinamico(Of IClase).Serializa(pobjeto, pstrFichero)
        End Sub

        Public Function DesSerializaXML(ByVal pstrXML As String) As IClase
            Return SerializaDinamico(Of IClase).DesSerializa(pstrXML)
        End Function

        Public Function DesSerializaXML(ByVal pobjXML As MemoryStream) As IClase
            Return SerializaDinamico(Of IClase).DesSerializa(pobjXML)
        End Function

        Public Shared Function Serializa(ByVal pobjeto As IClase) As String
            Dim strResultado As String
            ' IsSerializable reflects the Serializable attribute, which XmlSerializer itself does
            ' not need; a class without it gets String.Empty here.
            If GetType(IClase).IsSerializable Then
                Using sw As New StringWriter()

                    ' Built outside the Try, so a type the serializer cannot handle raises its
                    ' InvalidOperationException unwrapped.
                    Dim serializer As New XmlSerializer(GetType(IClase))
                    Try
                        serializer.Serialize(sw, pobjeto)
                    Catch ex As Exception
                        Throw New XmlDocSerializarException(ex)
                    End Try
                    ' A StringWriter yields a declaration with utf-16 encoding, whatever encoding
                    ' the text is later stored in.
                    strResultado = sw.ToString()

                End Using
            Else
                Return String.Empty
            End If

            Return strResultado
        End Function

        Public Shared Sub Serializa(ByVal pobjeto As IClase, ByVal pstrFichero As String)
            If GetType(IClase).IsSerializable Then
                ' Refuses to overwrite: an existing path raises XmlDocFicheroExistenteException
                ' instead.
                If Not File.Exists(pstrFichero) Then
                    Using fs As New FileStream(pstrFichero, FileMode.Create)
                        Dim serializer As New XmlSerializer(GetType(IClase))
                        Try
                            serializer.Serialize(fs, pobjeto)
                            Return
                        Catch ex As Exception
                            Throw New XmlDocSerializarException(ex)
                        End Try
                    End Using
                Else
                    Throw New XmlDocFicheroExistenteException("No es posible la serializacion, fichero " & pstrFichero & " existente")
                End If
            Else
                Throw New XmlDocNoSerializableException("El objeto " & pobjeto.ToString & " no es serializable")
            End If
        End Sub

        Public Shared Function DesSerializa(ByVal pstrXML As String) As IClase
            Dim clase As IClase

            If GetType(IClase).IsSerializable Then

                ' A Nothing string fails in StringReader's constructor, outside the Try, so that
                ' error is not wrapped.
                Using sr As New StringReader(pstrXML)
                    Try
                        Dim serializer As New XmlSerializer(GetType(IClase))
                        clase = DirectCast(serializer.Deserialize(sr), IClase)
                        Return clase

                    Catch ex As Exception
                        Throw New XmlDocDeserializarException(ex)
                    End Try
                End Using

            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Reads from the stream's current Position and leaves it open, so the caller rewinds it
        ''' first and disposes it afterwards.
        ''' </summary>
        Public Shared Function DesSerializa(ByVal pobjXML As MemoryStream) As IClase
            Dim clase As IClase

            If GetType(IClase).IsSerializable Then

                Try
                    Dim serializer As New XmlSerializer(GetType(IClase))
                    clase = DirectCast(serializer.Deserialize(pobjXML), IClase)
                Catch ex As Exception
                    Throw New XmlDocDeserializarException(ex)
                End Try
            Else
                Return Nothing

            End If
            Return clase
        End Function

    End Class
End Namespace
