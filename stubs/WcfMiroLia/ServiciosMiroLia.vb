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

    ' The MP3 -> OGG transcoding is a plain stand-in: it writes which chapters it would convert.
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
                    Dim estado As New EstadoCapitulo With {
                        .idCapitulo = r.GetInt32(0),
                        .EstadoMP3 = If(File.Exists(fichero & ".mp3"), Correcto, NoExiste),
                        .EstadoOGG = If(File.Exists(fichero & ".ogg"), Correcto, NoExiste)}
                    If convertir AndAlso estado.EstadoMP3 = Correcto AndAlso estado.EstadoOGG = NoExiste Then
                        Console.WriteLine("Convertiría a OGG el capítulo " & estado.idCapitulo & ": " & fichero & ".mp3")
                    End If
                    lista.Add(estado)
                End While
            End Using
        End Using
        Return lista.ToArray()
    End Function

End Class
