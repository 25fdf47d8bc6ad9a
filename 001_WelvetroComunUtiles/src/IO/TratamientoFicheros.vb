Option Strict On
Option Explicit On

#Region " Imports "
Imports System.IO
Imports System.Reflection.Assembly
#End Region

Namespace IO
#Region " Clase TratamientosFicheros """
    ''' <summary>
    ''' Shared path helpers used by the rotating trace listener. The rotation methods create the
    ''' target folder first when it does not exist.
    ''' </summary>
    <Serializable()> Public Class TratamientoFicheros

#Region " Métodos "
        ''' <summary>
        ''' Returns Nothing when the file does not exist; otherwise it returns an open read-only
        ''' stream that the caller has to close.
        ''' </summary>
        Public Shared Function CargaFichero(ByVal PathyNombreFichero As String) As FileStream
            Dim lobjFic As FileInfo
            Dim lobjFicAbierto As FileStream = Nothing

            lobjFic = New FileInfo(PathyNombreFichero)

            If Not lobjFic.Exists Then
                Return Nothing
            Else
                lobjFicAbierto = New FileStream(Path:=PathyNombreFichero, Mode:=FileMode.Open, Access:=FileAccess.Read)
                Return lobjFicAbierto
            End If

        End Function
        ''' <summary>
        ''' True only when the file exists and its length in bytes is at least the limit. A missing
        ''' file, or one below the limit, returns the default False.
        ''' </summary>
        Public Shared Function SuperaTamanio(ByVal PathyNombreFichero As String, ByVal plngTopeTamanio As Long) As Boolean
            Dim lobjFic As FileInfo

            lobjFic = New FileInfo(PathyNombreFichero)

            If Not lobjFic.Exists Then
                Return False
            End If

            If lobjFic.Length >= plngTopeTamanio Then
                Return True
            End If
        End Function
        ''' <summary>
        ''' Length in bytes. A missing file gives 0, because the function then ends without a
        ''' Return.
        ''' </summary>
        Public Shared Function TamanioFichero(ByVal PathyNombreFichero As String) As Long
            Dim lobjFic As FileInfo

            lobjFic = New FileInfo(PathyNombreFichero)

            If lobjFic.Exists Then
                Return lobjFic.Length
            End If

        End Function
        ''' <summary>
        ''' A missing file gives the default Date. The listener compares against that value to tell
        ''' that no creation date was found.
        ''' </summary>
        Public Shared Function FechaCreacionFichero(ByVal PathyNombreFichero As String) As Date
            Dim lobjFic As FileInfo

            lobjFic = New FileInfo(PathyNombreFichero)

            If lobjFic.Exists Then
                Return lobjFic.CreationTime
            End If
        End Function


        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Calcula la ruta absoluta en función de una relativa.
        ''' </summary>
        ''' <param name="mstrRutaFichero"></param>
        ''' <returns>La ruta del fichero de log absoluta</returns>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Shared Function CalculaRutaAbsoluta(ByVal mstrRutaFichero As String) As String
            ' Any colon is treated as a drive-qualified path, which is only normalized. Otherwise
            ' the path is resolved against the application base folder, so "logs\app.log" becomes
            ' BaseDirectory\logs\app.log.
            If mstrRutaFichero.IndexOf(":") >= 0 Then
                Return Path.GetFullPath(mstrRutaFichero)
            Else
                Return Path.GetFullPath(Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, mstrRutaFichero))
            End If
        End Function


        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Esta función recibe como parámetro un Path y en base a éste rota el fichero
        '''     de log (guarda una copia con la fecha del sistema y crea uno nuevo vacío).
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Shared Sub RotaFichero(ByVal PathyNombreFichero As String, ByVal pintModoRotado As TratamientoFicheros.ModoRotado, ByVal pobjDatosRotado As DatosRotado)
            ' SinRotado has no case and leaves the file untouched. PorTamanio passes 0 rotations,
            ' which selects the timestamped-copy branch of RotaFicheroPorNumero, so its
            ' NumeroRotaciones is ignored.
            Select Case pintModoRotado
                Case ModoRotado.PorDia
                    RotaFicheroPorDia(PathyNombreFichero, pobjDatosRotado.FechaRotacion)
                Case ModoRotado.PorMesAnio
                    RotaFicheroPorMes(PathyNombreFichero, pobjDatosRotado.FechaRotacion)
                Case ModoRotado.PorTamanio
                    RotaFicheroPorNumero(PathyNombreFichero, 0)
                Case ModoRotado.PorTamanioyNumero
                    RotaFicheroPorNumero(PathyNombreFichero, pobjDatosRotado.NumeroRotaciones)
                Case ModoRotado.PorHora
                    RotaFicheroPorHora(PathyNombreFichero, pobjDatosRotado.FechaRotacion)
            End Select
        End Sub
#End Region 'Métodos

#Region " Métodos Privados "
        ''' <summary>   
        '''     Implementa el mecanismo de Rotado de ficheros Por Número, tal que así:
        '''     <list type="">
        '''         <item>
        '''             Si no existe el directorio, se crea.
        '''         </item>
        '''         <item>
        '''             Se elimina el fichero con el número más alto de rotación, si existe.
        '''         </item>
        '''         <item>
        '''             Se recorren los números de rotación de mayor a menor, renombrando
        '''             cada fichero con el número siguiente. El fichero actual pasa a tener
        '''             el número 1.
        '''         </item>
        '''         <item>
        '''             Si el rotado se realiza sin número de rotaciones, se guarda una copia
        '''             con la fecha y hora actuales y se vacía el fichero.
        '''         </item>
        '''     </list>
        ''' </summary>
        ''' <param name="PathyNombreFichero">Nombre y path del fichero a Rotar por número.</param>
        ''' <param name="pintNumeroRotaciones">Número máximo de rotaciones por número.</param>
        ''' <remarks>
        ''' </remarks>
        Friend Shared Sub RotaFicheroPorNumero(ByVal PathyNombreFichero As String, ByVal pintNumeroRotaciones As Integer)
            Dim lobjDirectorio As DirectoryInfo
            Dim lobjFichero As FileInfo

            lobjFichero = New FileInfo(PathyNombreFichero)

            lobjDirectorio = New DirectoryInfo(lobjFichero.DirectoryName)
            If Not lobjDirectorio.Exists Then
                lobjDirectorio.Create()
            End If

            ' The live file is created empty when it is missing, so the renames and copies below
            ' always have a source.
            If Not lobjFichero.Exists Then
                lobjFichero.CreateText.Close()
                lobjFichero.CreationTime = Welvetro.Comun.Utiles.FechaHora.ZonaHoraria.Now
            End If

            ' Example with 3 rotations: file.3 is deleted, file.2 moves to file.3, file.1 to
            ' file.2 and the live file to file.1. An empty live file is then recreated.
            If pintNumeroRotaciones >= 1 Then

                lobjFichero = New FileInfo(PathyNombreFichero & "." & pintNumeroRotaciones.ToString)
                If lobjFichero.Exists Then
                    lobjFichero.Delete()

                    lobjFichero = Nothing
                End If

                ' The loop walks from highest to lowest so each target name is already free when
                ' MoveTo runs. A gap in the sequence is first filled with an empty file so the
                ' move has something to rename.
                For i As Integer = pintNumeroRotaciones To 1 Step -1
                    If i = 1 Then
                        lobjFichero = New FileInfo(PathyNombreFichero)
                    Else
                        lobjFichero = New FileInfo(PathyNombreFichero & "." & (i - 1).ToString)
                    End If

                    If Not lobjFichero.Exists Then
                        lobjFichero.CreateText.Close()
                        lobjFichero.CreationTime = Welvetro.Comun.Utiles.FechaHora.ZonaHoraria.Now
                    End If

                    lobjFichero.MoveTo(PathyNombreFichero & "." & i.ToString)
                Next

                ' After the last move the live name no longer exists, so it is recreated empty for
                ' the writer to reopen.
                lobjFichero = New FileInfo(PathyNombreFichero)
                If Not lobjFichero.Exists Then
                    lobjFichero.CreateText.Close()
                    lobjFichero.CreationTime = Welvetro.Comun.Utiles.FechaHora.ZonaHoraria.Now
                End If
            End If

            ' With 0, the live file is copied to file.yyyyMMddHHmmss, replacing a copy made in the
            ' same second, and CreateText then empties it. A negative count runs neither branch.
            If pintNumeroRotaciones = 0 Then
                lobjFichero = New FileInfo(PathyNombreFichero)
                lobjFichero.CopyTo(PathyNombreFichero & "." & FechaHora.ZonaHoraria.Now.ToString(format:="yyyyMMddHHmmss"), True)
                lobjFichero.CreateText.Close()
                lobjFichero.CreationTime = FechaHora.ZonaHoraria.Now
            End If
        End Sub
        ''' <summary>
        ''' The suffix comes from the date passed in. The listener passes the date of the period
        ''' being closed, so the archive is named after the month it holds. An existing archive with
        ''' the same name is overwritten, and CreateText then empties the live file. A missing live
        ''' file is not copied, only created.
        ''' </summary>
        Friend Shared Sub RotaFicheroPorMes(ByVal PathyNombreFichero As String, ByVal pdatFecha As Date)
            Dim lobjDirectorio As DirectoryInfo
            Dim lobjFichero As FileInfo

            lobjFichero = New FileInfo(PathyNombreFichero)

            lobjDirectorio = New DirectoryInfo(lobjFichero.DirectoryName)
            If Not lobjDirectorio.Exists Then
                lobjDirectorio.Create()
            End If

            If lobjFichero.Exists Then lobjFichero.CopyTo(PathyNombreFichero & "." & pdatFecha.ToString("yyyyMM"), True)
            lobjFichero.CreateText.Close()
            lobjFichero.CreationTime = Date.Now
        End Sub
        ''' <summary>
        ''' Same steps as RotaFicheroPorMes, using a day-and-hour suffix yyyyMMdd_HH.
        ''' </summary>
        Friend Shared Sub RotaFicheroPorHora(ByVal PathyNombreFichero As String, ByVal pdatFecha As Date)
            Dim lobjDirectorio As DirectoryInfo
            Dim lobjFichero As FileInfo

            lobjFichero = New FileInfo(PathyNombreFichero)

            lobjDirectorio = New DirectoryInfo(lobjFichero.DirectoryName)
            If Not lobjDirectorio.Exists Then
                lobjDirectorio.Create()
            End If

            If lobjFichero.Exists Then lobjFichero.CopyTo(PathyNombreFichero & "." & pdatFecha.ToString("yyyyMMdd_HH"), True)
            lobjFichero.CreateText.Close()
            lobjFichero.CreationTime = Date.Now
        End Sub
        ''' <summary>
        ''' Same steps as RotaFicheroPorMes, using a day suffix yyyyMMdd.
        ''' </summary>
        Friend Shared Sub RotaFicheroPorDia(ByVal PathyNombreFichero As String, ByVal pdatFecha As Date)
            Dim lobjDirectorio As DirectoryInfo
            Dim lobjFichero As FileInfo

            lobjFichero = New FileInfo(PathyNombreFichero)

            lobjDirectorio = New DirectoryInfo(lobjFichero.DirectoryName)
            If Not lobjDirectorio.Exists Then
                lobjDirectorio.Create()
            End If

            If lobjFichero.Exists Then lobjFichero.CopyTo(PathyNombreFichero & "." & pdatFecha.ToString("yyyyMMdd"), True)
            lobjFichero.CreateText.Close()
            lobjFichero.CreationTime = Date.Now
        End Sub


        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     A partir de un parámetro de cadena de texto, le sustituye los patrones,
        '''     apertura y cierre de corchete, por la cadena de formato deseada para el
        '''     manejo de la fecha dada por <code>DateTime.Now</code>. Y, si no existen,
        '''     los crea, así como el fichero.
        ''' </summary>
        ''' <param name="pathToReplace">
        '''     La ruta en la que buscar la sustitución del patrón por el formato de fecha
        '''     que contenga entre sus coresspondietes caracteres de agrupación de apertura
        '''     y cierre.
        ''' </param>
        ''' <returns>
        '''     La ruta con la sustitución del patrón por el formato de fecha indicado entre
        '''     los caracteres de apertura y cierre.
        ''' </returns>
        ''' <remarks>
        '''     Función Interna.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Friend Shared Function ResolveOrCreateRollingFile(ByVal pathToReplace As String) As String
            ' Path.Combine returns strRuta unchanged when it is already rooted, so an absolute
            ' pattern does not get BaseDirectory prepended.
            Dim strRuta As String = ReplacePattern(pathToReplace)
            Dim fi As New FileInfo(Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, strRuta))
            Dim di As New DirectoryInfo(fi.DirectoryName)

            If Not di.Exists Then
                di.Create()
            End If
            ' An existing file is kept as it is; only a missing one is created, empty.
            If Not fi.Exists Then
                fi.CreateText.Close()
            End If

            Return fi.FullName

        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     A partir de un parámetro de cadena de texto, le sustituye los patrones,
        '''     apertura y cierre de corchete, por la cadena de formato deseada para el
        '''     manejo de la fecha dada por <code>DateTime.Now</code>.
        ''' </summary>
        ''' <param name="data">
        '''     La ruta en la que buscar la sustitución del patrón por el formato de fecha
        '''     que contenga entre sus coresspondietes caracteres de agrupación de apertura
        '''     y cierre.
        ''' </param>
        ''' <returns>
        '''     La ruta con la sustitución del patrón por el formato de fecha indicado entre
        '''     los caracteres de apertura y cierre.
        ''' </returns>
        ''' <remarks>
        '''     Función Interna.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Friend Shared Function ReplacePattern(ByVal data As String) As String
            ' Only the first "{" and the first "}" are used. For example "logs\app_{yyyyMMdd}.log"
            ' gets the current date in that format. Empty braces "{}" leave the text unchanged.
            ' The date comes from DateTime.Now, not from ZonaHoraria.
            Dim pattern As String = ""
            Dim startPos As Integer = data.IndexOf("{")
            Dim endPos As Integer = data.IndexOf("}")
            If startPos >= 0 AndAlso endPos > 0 Then
                pattern = data.Substring(startPos + 1, endPos - startPos - 1)
            End If

            If pattern.Length > 0 Then 'its got pattern in it
                ' Replace swaps every occurrence of that same braced pattern, not only the first
                ' one.
                Return data.Replace("{" & pattern & "}", DateTime.Now.ToString(pattern))
            Else
                Return data
            End If
        End Function


#End Region

#Region " Clases Internas "

        ''' <summary>
        '''     Clase interna para el envío de parámetros complejos al a lógica interna
        '''     del trazado.
        ''' </summary>
        ''' <remarks>
        '''     Clase interna
        ''' </remarks>
        Public Class DatosRotado
            ''' <summary>
            ''' FechaRotacion names the date-based archives; NumeroRotaciones is read only in
            ''' PorTamanioyNumero mode.
            ''' </summary>
            Public FechaRotacion As Date
            Public NumeroRotaciones As Integer

            Sub New(ByVal pdatFechaRotacion As Date, ByVal pintNumeroRotaciones As Integer)
                FechaRotacion = pdatFechaRotacion
                NumeroRotaciones = pintNumeroRotaciones
            End Sub
        End Class
#End Region

#Region " Enumeraciones "
        ''' <summary>
        ''' The listener parses this enum from an integer in its configuration, so member order
        ''' fixes the values: SinRotado 0, PorTamanio 1, PorTamanioyNumero 2, PorDia 3, PorMesAnio
        ''' 4, PorHora 5. Reordering the members changes what existing configurations mean.
        ''' </summary>
        Public Enum ModoRotado
            SinRotado
            PorTamanio
            PorTamanioyNumero
            PorDia
            PorMesAnio
            PorHora
        End Enum
#End Region 'Enumeraciones
    End Class
#End Region 'Clase 
End Namespace
