Imports System.IO
Imports System.Xml.Serialization
Imports Xunit

''' <summary>
''' Serializes an Obra with two chapters through XmlSerializer and checks the XML shape. The
''' chapters are capitulo elements directly under obra, and each chapter's paragraphs are parrafo
''' items inside one parrafos element. It then deserializes the same text to confirm that titles and
''' paragraphs survive the round trip.
''' </summary>
Public Class ObraTests
    <Fact>
    Public Sub LosCapitulosSeRepitenBajoObraYLosParrafosVanEnUnSoloParrafos()
        Dim obra As New Obra
        obra.Capitulos.Add(New Capitulo With {.Titulo = "Uno", .Tiempo = "00:10", .Parrafos = New List(Of String) From {"a", "b"}})
        obra.Capitulos.Add(New Capitulo With {.Titulo = "Dos"})
        Dim texto As New StringWriter
        Dim serializador As New XmlSerializer(GetType(Obra))
        serializador.Serialize(texto, obra)

        Dim xml = XDocument.Parse(texto.ToString).Root
        Assert.Equal("obra", xml.Name.LocalName)
        ' Elements lists only direct children of the root, so any wrapper element around the
        ' chapters would make this fail.
        Assert.Equal({"capitulo", "capitulo"}, xml.Elements.Select(Function(x) x.Name.LocalName))
        Dim primero = xml.Elements.First
        Assert.Equal("Uno", primero.Element("titulo").Value)
        Assert.Equal({"a", "b"}, primero.Element("parrafos").Elements("parrafo").Select(Function(x) x.Value))

        Dim leida = CType(serializador.Deserialize(New StringReader(texto.ToString)), Obra)
        Assert.Equal({"Uno", "Dos"}, leida.Capitulos.Select(Function(c) c.Titulo))
        Assert.Equal({"a", "b"}, leida.Capitulos(0).Parrafos)
    End Sub
End Class
