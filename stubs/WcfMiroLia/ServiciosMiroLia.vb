' Working replacement for the program's file service: the contract the client proxy expects and its operations.
<DataContract(Name:="EstadoCapitulo", [Namespace]:="http://schemas.datacontract.org/2004/07/WcfMiroLia")>
Public Class EstadoCapitulo
    <DataMember> Public Property EstadoMP3 As String
    <DataMember> Public Property EstadoOGG As String
    <DataMember> Public Property idCapitulo As Integer
End Class

' Name, namespace and parameter names give the actions and message bodies of src/servicioMirolia/Reference.vb.
<ServiceContract(Name:="IServiciosMiroLia", [Namespace]:="http://tempuri.org/")>
Public Interface IServiciosMiroLia
    <OperationContract> Sub GeneraDirectorio(Directorio As String)
    <OperationContract> Sub ActualizaDirectorio(DirectorioAnterior As String, DirectorioNuevo As String)
    <OperationContract> Function ObtieneEstadoCapitulo(Capitulo As Integer) As EstadoCapitulo
    <OperationContract> Function ObtieneEstadoCapitulos(idObraVersion As Integer?) As EstadoCapitulo()
    <OperationContract> Function ActualizaObraVersion(idObraVersion As Integer) As EstadoCapitulo()
End Interface

Public Class ServiciosMiroLia
    Implements IServiciosMiroLia

    Private Const Correcto As String = "Correcto"
    Private Const NoExiste As String = "No existe"

    ' Chapter -> version -> work -> author, for the audio path root/<author>/<work>/<chapter>.
    Private Const Consulta As String =
        "SELECT c.idCapitulos, c.CodigoCapituloNuevo, o.Codigo, a.Codigo FROM capitulos c " &
        "JOIN obrasversion v ON v.idObrasVersion = c.idObrasVersion " &
        "JOIN obras o ON o.idObras = v.idObra " &
        "JOIN autores a ON a.idAutores = o.idAutor "

    Public Shared ReadOnly Property Raiz As String
        Get
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, If(ConfigurationManager.AppSettings("Raiz"), "media"))
        End Get
    End Property

    ' The client joins author and work codes with "\": that stands for the folder separator.
    Private Shared Function Ruta(nombre As String) As String
        Return Path.Combine(Raiz, nombre.Replace("\"c, Path.DirectorySeparatorChar))
    End Function

    Public Sub GeneraDirectorio(Directorio As String) Implements IServiciosMiroLia.GeneraDirectorio
        Directory.CreateDirectory(Ruta(Directorio))
        Console.WriteLine("Creado " & Ruta(Directorio))
    End Sub

    Public Sub ActualizaDirectorio(DirectorioAnterior As String, DirectorioNuevo As String) Implements IServiciosMiroLia.ActualizaDirectorio
        Directory.Move(Ruta(DirectorioAnterior), Ruta(DirectorioNuevo))
        Console.WriteLine("Movido " & Ruta(DirectorioAnterior) & " a " & Ruta(DirectorioNuevo))
    End Sub

    Public Function ObtieneEstadoCapitulo(Capitulo As Integer) As EstadoCapitulo Implements IServiciosMiroLia.ObtieneEstadoCapitulo
        Return Estados("WHERE c.idCapitulos = @id", Capitulo).FirstOrDefault()
    End Function

    Public Function ObtieneEstadoCapitulos(idObraVersion As Integer?) As EstadoCapitulo() Implements IServiciosMiroLia.ObtieneEstadoCapitulos
        If idObraVersion Is Nothing Then Return Estados("", Nothing)
        Return Estados("WHERE c.idObrasVersion = @id", idObraVersion.Value)
    End Function

    ' Converts each chapter's MP3 that has no OGG yet, then returns the version's chapter states.
    Public Function ActualizaObraVersion(idObraVersion As Integer) As EstadoCapitulo() Implements IServiciosMiroLia.ActualizaObraVersion
        Return Estados("WHERE c.idObrasVersion = @id", idObraVersion, True)
    End Function

    Private Shared Function Estados(filtro As String, id As Object, Optional convertir As Boolean = False) As EstadoCapitulo()
        Dim lista As New List(Of EstadoCapitulo)
        Using cn As New MySqlConnection(ConfigurationManager.ConnectionStrings("mirolia").ConnectionString)
            cn.Open()
            Dim cmd As New MySqlCommand(Consulta & filtro & " ORDER BY c.idCapitulos", cn)
            If id IsNot Nothing Then cmd.Parameters.AddWithValue("@id", id)
            Using r As MySqlDataReader = cmd.ExecuteReader()
                While r.Read()
                    Dim fichero As String = Path.Combine(Raiz, Convert.ToString(r(3)), Convert.ToString(r(2)), Convert.ToString(r(1)))
                    If convertir AndAlso File.Exists(fichero & ".mp3") AndAlso Not File.Exists(fichero & ".ogg") Then ConvierteOGG(fichero)
                    Dim estado As New EstadoCapitulo With {
                        .idCapitulo = r.GetInt32(0),
                        .EstadoMP3 = If(File.Exists(fichero & ".mp3"), Correcto, NoExiste),
                        .EstadoOGG = If(File.Exists(fichero & ".ogg"), Correcto, NoExiste)}
                    lista.Add(estado)
                End While
            End Using
        End Using
        Return lista.ToArray()
    End Function

    ' Writes fichero.ogg (Ogg Vorbis, same channels and sample rate) from fichero.mp3: NLayer decodes, OggVorbisEncoder encodes.
    ' On failure the error goes to the console and no .ogg is left.
    Private Shared Sub ConvierteOGG(fichero As String)
        Try
            Using mp3 As New MpegFile(fichero & ".mp3"), ogg As FileStream = File.Create(fichero & ".ogg")
                Dim canales As Integer = mp3.Channels
                Dim info As VorbisInfo = VorbisInfo.InitVariableBitRate(canales, mp3.SampleRate, 0.5F)
                Dim estado As ProcessingState = ProcessingState.Create(info)
                Dim flujo As New OggStream(New Random().Next())
                flujo.PacketIn(HeaderPacketBuilder.BuildInfoPacket(info))
                flujo.PacketIn(HeaderPacketBuilder.BuildCommentsPacket(New Comments()))
                flujo.PacketIn(HeaderPacketBuilder.BuildBooksPacket(info))
                EscribePaginas(estado, flujo, ogg, True)
                ' NLayer gives interleaved samples; the encoder takes one array per channel.
                Dim muestras(4096 * canales - 1) As Single
                Dim leidas As Integer = mp3.ReadSamples(muestras, 0, muestras.Length) \ canales
                If leidas = 0 Then Throw New InvalidDataException("Sin audio MPEG")
                While leidas > 0
                    Dim datos(canales - 1)() As Single
                    For c As Integer = 0 To canales - 1
                        datos(c) = New Single(leidas - 1) {}
                        For i As Integer = 0 To leidas - 1
                            datos(c)(i) = muestras(i * canales + c)
                        Next
                    Next
                    estado.WriteData(datos, leidas, 0)
                    EscribePaginas(estado, flujo, ogg)
                    leidas = mp3.ReadSamples(muestras, 0, muestras.Length) \ canales
                End While
                estado.WriteEndOfStream()
                EscribePaginas(estado, flujo, ogg, True)
            End Using
            Console.WriteLine("Convertido " & fichero & ".mp3 a OGG")
        Catch ex As Exception
            File.Delete(fichero & ".ogg")
            Console.WriteLine("No se pudo convertir " & fichero & ".mp3: " & ex.Message)
        End Try
    End Sub

    ' Moves the encoded packets into the Ogg stream and writes its pages (forzar: also the last, unfilled one).
    Private Shared Sub EscribePaginas(estado As ProcessingState, flujo As OggStream, destino As Stream, Optional forzar As Boolean = False)
        Dim paquete As OggPacket = Nothing
        Dim pagina As OggPage = Nothing
        While estado.PacketOut(paquete)
            flujo.PacketIn(paquete)
        End While
        While flujo.PageOut(pagina, forzar)
            destino.Write(pagina.Header, 0, pagina.Header.Length)
            destino.Write(pagina.Body, 0, pagina.Body.Length)
        End While
    End Sub

End Class
