' Describes a work as XML that XmlSerializer can read and write: a root "obra" element holds
' repeated "capitulo" elements, each with a title, a time text and a list of paragraph strings.
Imports System.Xml.Serialization

<XmlRoot("obra")>
Public Class Obra
    Private m_Capitulos As List(Of Capitulo)

    Public Sub New()
        ' XmlSerializer needs this public parameterless constructor, and it gives a new work an
        ' empty chapter list.
        Capitulos = New List(Of Capitulo)
    End Sub

    ''' <summary>
    ''' Chapters are written directly under "obra", with no wrapper element.
    ''' </summary>
    <XmlElement("capitulo")>
    Public Property Capitulos As List(Of Capitulo)
        Get
            Return m_Capitulos
        End Get
        Set(value As List(Of Capitulo))
            m_Capitulos = value
        End Set
    End Property
End Class

Public Class Capitulo
    Private m_Titulo As String
    Private m_Tiempo As String
    ''' <summary>
    ''' Nothing on a new Capitulo until it is set.
    ''' </summary>
    Private m_Parrafos As List(Of String)

    <XmlElement("titulo")>
    Public Property Titulo As String
        Get
            Return m_Titulo
        End Get
        Set(value As String)
            m_Titulo = value
        End Set
    End Property

    <XmlElement("tiempo")>
    Public Property Tiempo As String
        Get
            Return m_Tiempo
        End Get
        Set(value As String)
            m_Tiempo = value
        End Set
    End Property

    ''' <summary>
    ''' Paragraphs are written inside a "parrafos" wrapper, one "parrafo" element each.
    ''' </summary>
    <XmlArray("parrafos")>
    <XmlArrayItem("parrafo", GetType(String))>
    Public Property Parrafos As List(Of String)
        Get
            Return m_Parrafos
        End Get
        Set(value As List(Of String))
            m_Parrafos = value
        End Set
    End Property

End Class
