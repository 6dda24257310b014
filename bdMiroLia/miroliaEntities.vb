' The program's own data model: the miroliaEntities context (Entity Framework 5, ObjectContext) and its entity classes.
Imports System.Data.Metadata.Edm
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses

<Assembly: EdmSchema>
<Assembly: EdmRelationship(Entidad.NS, "FK_obras_autores", "autores", RelationshipMultiplicity.One, GetType(autores), "obras", RelationshipMultiplicity.Many, GetType(obras), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_obrasversion_obras", "obras", RelationshipMultiplicity.One, GetType(obras), "obrasversion", RelationshipMultiplicity.Many, GetType(obrasversion), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_capitulos_obrasversion", "obrasversion", RelationshipMultiplicity.One, GetType(obrasversion), "capitulos", RelationshipMultiplicity.Many, GetType(capitulos), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_capitulos_ficheros", "ficheros", RelationshipMultiplicity.ZeroOrOne, GetType(ficheros), "capitulos", RelationshipMultiplicity.Many, GetType(capitulos), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_capitulos_ficheros1", "ficheros1", RelationshipMultiplicity.ZeroOrOne, GetType(ficheros), "capitulos", RelationshipMultiplicity.Many, GetType(capitulos), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_obrascolecciones_obras", "obras", RelationshipMultiplicity.One, GetType(obras), "obrascolecciones", RelationshipMultiplicity.Many, GetType(obrascolecciones), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_obrascolecciones_colecciones", "colecciones", RelationshipMultiplicity.One, GetType(colecciones), "obrascolecciones", RelationshipMultiplicity.Many, GetType(obrascolecciones), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_autorescolecciones_autores", "autores", RelationshipMultiplicity.One, GetType(autores), "autorescolecciones", RelationshipMultiplicity.Many, GetType(autorescolecciones), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_autorescolecciones_colecciones", "colecciones", RelationshipMultiplicity.One, GetType(colecciones), "autorescolecciones", RelationshipMultiplicity.Many, GetType(autorescolecciones), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_coleccionescolecciones_colecciones", "colecciones", RelationshipMultiplicity.One, GetType(colecciones), "coleccionescolecciones", RelationshipMultiplicity.Many, GetType(coleccionescolecciones), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_coleccionescolecciones_colecciones1", "colecciones1", RelationshipMultiplicity.One, GetType(colecciones), "coleccionescolecciones1", RelationshipMultiplicity.Many, GetType(coleccionescolecciones), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_generos_obras", "obras", RelationshipMultiplicity.One, GetType(obras), "generos", RelationshipMultiplicity.Many, GetType(generos), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_enlacesexternosautores_autores", "autores", RelationshipMultiplicity.One, GetType(autores), "enlacesexternosautores", RelationshipMultiplicity.Many, GetType(enlacesexternosautores), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_enumeraciones_gruposenumeraciones", "gruposenumeraciones", RelationshipMultiplicity.One, GetType(gruposenumeraciones), "enumeraciones", RelationshipMultiplicity.Many, GetType(enumeraciones), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_usuarios_gruposusuarios", "gruposusuarios", RelationshipMultiplicity.One, GetType(gruposusuarios), "usuarios", RelationshipMultiplicity.Many, GetType(usuarios), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_usuarios_enumeraciones", "enumeraciones", RelationshipMultiplicity.ZeroOrOne, GetType(enumeraciones), "usuarios", RelationshipMultiplicity.Many, GetType(usuarios), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_autorizacionesusuarios_permisos", "permisos", RelationshipMultiplicity.One, GetType(permisos), "autorizacionesusuarios", RelationshipMultiplicity.Many, GetType(autorizacionesusuarios), True)>
<Assembly: EdmRelationship(Entidad.NS, "FK_autorizacionesgrupos_permisos", "permisos", RelationshipMultiplicity.One, GetType(permisos), "autorizacionesgrupos", RelationshipMultiplicity.Many, GetType(autorizacionesgrupos), True)>

Public Class miroliaEntities
    Inherits ObjectContext

    ''' <summary>
    ''' The string is passed straight to ObjectContext, so it must be an entity connection string
    ''' (metadata, provider and provider connection string) or a "name=" reference to one.
    ''' Utilidades.ObtieneCBD reads the configured "miroliaEntities" entry and NuevaConexion hands
    ''' it here. The second argument makes "miroliaEntities" the default container, which is why
    ''' each set property below can name its set without a container prefix.
    ''' </summary>
    Public Sub New(connectionString As String)
        MyBase.New(connectionString, "miroliaEntities")
        ' With lazy loading on, the first read of a navigation property on a tracked entity, such
        ' as obras.autores or autores.obras, loads the related rows. With it off, those ends stay
        ' empty or Nothing until Load or Include is used. Code that walks relationships therefore
        ' depends on this line, and also needs the context to still be open when it walks them.
        ContextOptions.LazyLoadingEnabled = True
    End Sub

    Public ReadOnly Property autores As ObjectSet(Of autores)
        Get
            ' CreateObjectSet builds a new ObjectSet each time this property is read, so two reads
            ' return two objects. Both work over this one context, so queries, AddObject and
            ' DeleteObject through either are tracked together and saved by the same SaveChanges.
            ' The string must equal the entity set name in the container, otherwise the call
            ' throws.
            Return CreateObjectSet(Of autores)("autores")
        End Get
    End Property

    Public ReadOnly Property obras As ObjectSet(Of obras)
        Get
            ' Works like the autores set; obras rows reached here and through autores.obras are
            ' the same tracked instances, because the context keeps one object per key.
            Return CreateObjectSet(Of obras)("obras")
        End Get
    End Property

    Public ReadOnly Property obrasversion As ObjectSet(Of obrasversion)
        Get
            ' Versions can be loaded here directly or through obras.obrasversion; either way the
            ' context tracks one object per idObrasVersion value.
            Return CreateObjectSet(Of obrasversion)("obrasversion")
        End Get
    End Property

    Public ReadOnly Property capitulos As ObjectSet(Of capitulos)
        Get
            ' Chapters reached through this set have their two ficheros ends loaded only when
            ' touched, so listing chapters does not pull file contents unless ficheros or
            ' ficheros1 is read.
            Return CreateObjectSet(Of capitulos)("capitulos")
        End Get
    End Property

    Public ReadOnly Property colecciones As ObjectSet(Of colecciones)
        Get
            Return CreateObjectSet(Of colecciones)("colecciones")
        End Get
    End Property

    Public ReadOnly Property obrascolecciones As ObjectSet(Of obrascolecciones)
        Get
            Return CreateObjectSet(Of obrascolecciones)("obrascolecciones")
        End Get
    End Property

    Public ReadOnly Property autorescolecciones As ObjectSet(Of autorescolecciones)
        Get
            Return CreateObjectSet(Of autorescolecciones)("autorescolecciones")
        End Get
    End Property

    Public ReadOnly Property coleccionescolecciones As ObjectSet(Of coleccionescolecciones)
        Get
            Return CreateObjectSet(Of coleccionescolecciones)("coleccionescolecciones")
        End Get
    End Property

    Public ReadOnly Property generos As ObjectSet(Of generos)
        Get
            Return CreateObjectSet(Of generos)("generos")
        End Get
    End Property

    Public ReadOnly Property enlacesexternosautores As ObjectSet(Of enlacesexternosautores)
        Get
            Return CreateObjectSet(Of enlacesexternosautores)("enlacesexternosautores")
        End Get
    End Property

    ''' <summary>
    ''' Every materialized ficheros carries its whole Binario array, so a query over this set
    ''' without a projection reads all file contents it returns.
    ''' </summary>
    Public ReadOnly Property ficheros As ObjectSet(Of ficheros)
        Get
            Return CreateObjectSet(Of ficheros)("ficheros")
        End Get
    End Property

    Public ReadOnly Property enumeraciones As ObjectSet(Of enumeraciones)
        Get
            Return CreateObjectSet(Of enumeraciones)("enumeraciones")
        End Get
    End Property

    Public ReadOnly Property gruposenumeraciones As ObjectSet(Of gruposenumeraciones)
        Get
            Return CreateObjectSet(Of gruposenumeraciones)("gruposenumeraciones")
        End Get
    End Property

    ''' <summary>
    ''' eventos takes part in no declared relationship, so this set is the only way the context
    ''' reaches its rows.
    ''' </summary>
    Public ReadOnly Property eventos As ObjectSet(Of eventos)
        Get
            Return CreateObjectSet(Of eventos)("eventos")
        End Get
    End Property

    ''' <summary>
    ''' menus has no navigation properties, so its rows are reached only through this set, and
    ''' parent menus are found by comparing idMenuPadre values in queries.
    ''' </summary>
    Public ReadOnly Property menus As ObjectSet(Of menus)
        Get
            Return CreateObjectSet(Of menus)("menus")
        End Get
    End Property

    ''' <summary>
    ''' gruposmenus is not related to any other type by an association, so menus.idGrupoMenu and
    ''' gruposusuarios.idGrupoMenu must be matched to it by value.
    ''' </summary>
    Public ReadOnly Property gruposmenus As ObjectSet(Of gruposmenus)
        Get
            Return CreateObjectSet(Of gruposmenus)("gruposmenus")
        End Get
    End Property

    ''' <summary>
    ''' Users reached here lazily load their group and their optional enumeraciones entry on first
    ''' access to those properties.
    ''' </summary>
    Public ReadOnly Property usuarios As ObjectSet(Of usuarios)
        Get
            Return CreateObjectSet(Of usuarios)("usuarios")
        End Get
    End Property

    Public ReadOnly Property gruposusuarios As ObjectSet(Of gruposusuarios)
        Get
            Return CreateObjectSet(Of gruposusuarios)("gruposusuarios")
        End Get
    End Property

    Public ReadOnly Property permisos As ObjectSet(Of permisos)
        Get
            Return CreateObjectSet(Of permisos)("permisos")
        End Get
    End Property

    ''' <summary>
    ''' Per-user grants are related only to permisos by an association; their idUsuario is a plain
    ''' value, so joining to usuarios has to be written in the query.
    ''' </summary>
    Public ReadOnly Property autorizacionesusuarios As ObjectSet(Of autorizacionesusuarios)
        Get
            Return CreateObjectSet(Of autorizacionesusuarios)("autorizacionesusuarios")
        End Get
    End Property

    ''' <summary>
    ''' Per-group grants are related only to permisos; their idGrupo is matched to gruposusuarios by
    ''' value in queries.
    ''' </summary>
    Public ReadOnly Property autorizacionesgrupos As ObjectSet(Of autorizacionesgrupos)
        Get
            Return CreateObjectSet(Of autorizacionesgrupos)("autorizacionesgrupos")
        End Get
    End Property
End Class

' Base of the entity classes: change reporting for the scalar properties (only real changes) and access to the related ends.
Public MustInherit Class Entidad
    Inherits EntityObject
    ''' <summary>
    ''' Namespace of the conceptual model. The EdmEntityType attributes, the assembly's
    ''' EdmRelationship attributes and the names built in Coleccion and Referencia all use it, so
    ''' "FK_obras_autores" is looked up as "miroliaModel.FK_obras_autores". If it stops matching the
    ''' model's namespace, every type mapping and every navigation fails together.
    ''' </summary>
    Friend Const NS As String = "miroliaModel"

    ''' <summary>
    ''' Example with Codigo holding "A": setting "A" again returns at the equality check, so the
    ''' entity stays Unchanged and no UPDATE is produced. Setting "B" reports Changing, writes the
    ''' field and then reports Changed, which marks Codigo as modified. Changing must come before
    ''' the write so the tracker sees the old value. CallerMemberName fills propiedad with the
    ''' calling property's name, which must be a scalar property of the model, or the report throws.
    ''' </summary>
    Protected Sub Asigna(Of T)(ByRef campo As T, valor As T, <System.Runtime.CompilerServices.CallerMemberName> Optional propiedad As String = Nothing)
        ' The default comparer treats strings and Nullable values by value: Nothing equals
        ' Nothing, but Nothing differs from "". It compares Byte() arrays by reference, so a new
        ' array with identical bytes counts as a change, while editing an existing array in place
        ' is never reported. The early return also lets a caller assign a key property its current
        ' value on an attached entity without meeting EF's refusal to change keys.
        If Collections.Generic.EqualityComparer(Of T).Default.Equals(campo, valor) Then Return
        ReportPropertyChanging(propiedad)
        ' campo is ByRef, so this assignment writes the property's own backing field between the
        ' two reports.
        campo = valor
        ReportPropertyChanged(propiedad)
    End Sub

    ''' <summary>
    ''' Prefixes the relationship name with NS and asks the RelationshipManager for the collection
    ''' at the target role. For example, Coleccion(Of obras)("FK_obras_autores", "obras") on an
    ''' autores gives the obras related to that author. The relationship and role strings must match
    ''' one of the assembly's EdmRelationship attributes, or the lookup throws.
    ''' </summary>
    Protected Function Coleccion(Of T As {Class, IEntityWithRelationships})(relacion As String, rol As String) As EntityCollection(Of T)
        Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of T)(NS & "." & relacion, rol)
    End Function

    ''' <summary>
    ''' Counterpart of Coleccion for single-valued ends (One or ZeroOrOne). Callers read or write
    ''' Value, which is Nothing when no entity is related or, with lazy loading off, when the end
    ''' has not been loaded yet.
    ''' </summary>
    Protected Function Referencia(Of T As {Class, IEntityWithRelationships})(relacion As String, rol As String) As EntityReference(Of T)
        Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of T)(NS & "." & relacion, rol)
    End Function
End Class

''' <summary>
''' Author entity, keyed by idAutores. It exposes only its works and its external links;
''' FK_autorescolecciones_autores has no property on this side, so an author's collections are found
''' from autorescolecciones.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="autores")>
Public Class autores
    Inherits Entidad
    ''' <summary>
    ''' Backing fields change only through Asigna. The Date? fields hold Nothing for unknown dates;
    ''' Fecha is a plain Date and is never null, so on a new instance it holds Date.MinValue until
    ''' it is set.
    ''' </summary>
    Private _idAutores As Integer, _Codigo As String, _Nombre As String, _Apellidos As String, _OrdenListado As String, _FechaNacimiento As Date?, _FechaFallecimiento As Date?, _idSexo As Integer?, _idNacionalidad As Integer?, _Fecha As Date

    ''' <summary>
    ''' EntityKeyProperty makes idAutores the identity the context tracks. Two autores objects with
    ''' the same value cannot be attached to one context, and assigning a different value to an
    ''' attached, saved instance is refused by EF.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idAutores As Integer
        Get
            Return _idAutores
        End Get
        Set(v As Integer)
            Asigna(_idAutores, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property Codigo As String
        Get
            Return _Codigo
        End Get
        Set(v As String)
            Asigna(_Codigo, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Nombre As String
        Get
            Return _Nombre
        End Get
        Set(v As String)
            Asigna(_Nombre, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Apellidos As String
        Get
            Return _Apellidos
        End Get
        Set(v As String)
            Asigna(_Apellidos, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property OrdenListado As String
        Get
            Return _OrdenListado
        End Get
        Set(v As String)
            Asigna(_OrdenListado, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property FechaNacimiento As Date?
        Get
            Return _FechaNacimiento
        End Get
        Set(v As Date?)
            Asigna(_FechaNacimiento, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property FechaFallecimiento As Date?
        Get
            Return _FechaFallecimiento
        End Get
        Set(v As Date?)
            Asigna(_FechaFallecimiento, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property idSexo As Integer?
        Get
            Return _idSexo
        End Get
        Set(v As Integer?)
            Asigna(_idSexo, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property idNacionalidad As Integer?
        Get
            Return _idNacionalidad
        End Get
        Set(v As Integer?)
            Asigna(_idNacionalidad, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property Fecha As Date
        Get
            Return _Fecha
        End Get
        Set(v As Date)
            Asigna(_Fecha, v)
        End Set
    End Property

    ''' <summary>
    ''' Many end of FK_obras_autores. The collection comes from the relationship manager, so adding
    ''' an obras to it also sets that obra's autores reference, and removing it clears that
    ''' reference.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_obras_autores", "obras")> Public ReadOnly Property obras As EntityCollection(Of obras)
        Get
            Return Coleccion(Of obras)("FK_obras_autores", "obras")
        End Get
    End Property

    ''' <summary>
    ''' Many end of FK_enlacesexternosautores_autores. enlacesexternosautores has no reference back,
    ''' so a link only names its author through idAutor.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_enlacesexternosautores_autores", "enlacesexternosautores")> Public ReadOnly Property enlacesexternosautores As EntityCollection(Of enlacesexternosautores)
        Get
            Return Coleccion(Of enlacesexternosautores)("FK_enlacesexternosautores_autores", "enlacesexternosautores")
        End Get
    End Property
End Class

''' <summary>
''' Work entity. Its autores end has multiplicity One, and it is the one-side parent of versions,
''' collection memberships and genre rows.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="obras")>
Public Class obras
    Inherits Entidad
    ''' <summary>
    ''' _idAutor sits beside the autores reference. FK_obras_autores is declared as a foreign-key
    ''' association (last attribute argument True), so the relationship is carried by a scalar of
    ''' obras rather than by a separate link, as the model's mapping defines.
    ''' </summary>
    Private _idObras As Integer, _idAutor As Integer, _Codigo As String, _TituloOriginal As String, _idIdioma As Integer?

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idObras As Integer
        Get
            Return _idObras
        End Get
        Set(v As Integer)
            Asigna(_idObras, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idAutor As Integer
        Get
            Return _idAutor
        End Get
        Set(v As Integer)
            Asigna(_idAutor, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property Codigo As String
        Get
            Return _Codigo
        End Get
        Set(v As String)
            Asigna(_Codigo, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property TituloOriginal As String
        Get
            Return _TituloOriginal
        End Get
        Set(v As String)
            Asigna(_TituloOriginal, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property idIdioma As Integer?
        Get
            Return _idIdioma
        End Get
        Set(v As Integer?)
            Asigna(_idIdioma, v)
        End Set
    End Property

    ''' <summary>
    ''' Reading Value lazily loads the author when the context allows it. Setting it to another
    ''' autores moves this obra from the old author's obras collection to the new one's, because
    ''' both ends belong to the same relationship.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_obras_autores", "autores")> Public Property autores As autores
        Get
            Return Referencia(Of autores)("FK_obras_autores", "autores").Value
        End Get
        Set(v As autores)
            Referencia(Of autores)("FK_obras_autores", "autores").Value = v
        End Set
    End Property

    ''' <summary>
    ''' Versions of this work; each obrasversion points back through its own obras reference, and
    ''' additions here set that reference.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_obrasversion_obras", "obrasversion")> Public ReadOnly Property obrasversion As EntityCollection(Of obrasversion)
        Get
            Return Coleccion(Of obrasversion)("FK_obrasversion_obras", "obrasversion")
        End Get
    End Property

    <EdmRelationshipNavigationProperty(NS, "FK_obrascolecciones_obras", "obrascolecciones")> Public ReadOnly Property obrascolecciones As EntityCollection(Of obrascolecciones)
        Get
            Return Coleccion(Of obrascolecciones)("FK_obrascolecciones_obras", "obrascolecciones")
        End Get
    End Property

    ''' <summary>
    ''' Genre rows of this work; generos has no navigation back, so this collection is the only way
    ''' to reach them from an obra.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_generos_obras", "generos")> Public ReadOnly Property generos As EntityCollection(Of generos)
        Get
            Return Coleccion(Of generos)("FK_generos_obras", "generos")
        End Get
    End Property
End Class

''' <summary>
''' Version of a work, one-side child of obras and one-side parent of capitulos through
''' FK_capitulos_obrasversion.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="obrasversion")>
Public Class obrasversion
    Inherits Entidad
    ''' <summary>
    ''' CodigoNuevo, CodigoAntiguo, Titulo, Idioma and FeRecomendada may be Nothing. DosCanales is a
    ''' non-null Boolean, so a new version starts with False until it is set.
    ''' </summary>
    Private _idObrasVersion As Integer, _idObra As Integer, _CodigoNuevo As String, _CodigoAntiguo As String, _Titulo As String, _Idioma As Integer?, _DosCanales As Boolean, _FeRecomendada As Date?

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idObrasVersion As Integer
        Get
            Return _idObrasVersion
        End Get
        Set(v As Integer)
            Asigna(_idObrasVersion, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idObra As Integer
        Get
            Return _idObra
        End Get
        Set(v As Integer)
            Asigna(_idObra, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property CodigoNuevo As String
        Get
            Return _CodigoNuevo
        End Get
        Set(v As String)
            Asigna(_CodigoNuevo, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property CodigoAntiguo As String
        Get
            Return _CodigoAntiguo
        End Get
        Set(v As String)
            Asigna(_CodigoAntiguo, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Titulo As String
        Get
            Return _Titulo
        End Get
        Set(v As String)
            Asigna(_Titulo, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Idioma As Integer?
        Get
            Return _Idioma
        End Get
        Set(v As Integer?)
            Asigna(_Idioma, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property DosCanales As Boolean
        Get
            Return _DosCanales
        End Get
        Set(v As Boolean)
            Asigna(_DosCanales, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property FeRecomendada As Date?
        Get
            Return _FeRecomendada
        End Get
        Set(v As Date?)
            Asigna(_FeRecomendada, v)
        End Set
    End Property

    ''' <summary>
    ''' Single-valued end of FK_obrasversion_obras with multiplicity One; assigning a different
    ''' obras moves the version between the two works' obrasversion collections.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_obrasversion_obras", "obras")> Public Property obras As obras
        Get
            Return Referencia(Of obras)("FK_obrasversion_obras", "obras").Value
        End Get
        Set(v As obras)
            Referencia(Of obras)("FK_obrasversion_obras", "obras").Value = v
        End Set
    End Property

    ''' <summary>
    ''' The collection has no order of its own; Orden on each capitulos is a separate integer, so
    ''' any sequence has to come from sorting on it.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_capitulos_obrasversion", "capitulos")> Public ReadOnly Property capitulos As EntityCollection(Of capitulos)
        Get
            Return Coleccion(Of capitulos)("FK_capitulos_obrasversion", "capitulos")
        End Get
    End Property
End Class

''' <summary>
''' Chapter entity. It hangs from one obrasversion and may point to up to two ficheros through two
''' separate ZeroOrOne associations.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="capitulos")>
Public Class capitulos
    Inherits Entidad
    ''' <summary>
    ''' idFicheroHTML and idFicheroRTF are Integer? so either may be Nothing. Obsoleto and Orden are
    ''' non-null and default to False and 0 on a new instance.
    ''' </summary>
    Private _idCapitulos As Integer, _idObrasVersion As Integer, _Orden As Integer, _CodigoCapituloNuevo As String, _ISBN As String, _Titulo As String, _Obsoleto As Boolean, _idFicheroHTML As Integer?, _idFicheroRTF As Integer?

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idCapitulos As Integer
        Get
            Return _idCapitulos
        End Get
        Set(v As Integer)
            Asigna(_idCapitulos, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idObrasVersion As Integer
        Get
            Return _idObrasVersion
        End Get
        Set(v As Integer)
            Asigna(_idObrasVersion, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property Orden As Integer
        Get
            Return _Orden
        End Get
        Set(v As Integer)
            Asigna(_Orden, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property CodigoCapituloNuevo As String
        Get
            Return _CodigoCapituloNuevo
        End Get
        Set(v As String)
            Asigna(_CodigoCapituloNuevo, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property ISBN As String
        Get
            Return _ISBN
        End Get
        Set(v As String)
            Asigna(_ISBN, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Titulo As String
        Get
            Return _Titulo
        End Get
        Set(v As String)
            Asigna(_Titulo, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property Obsoleto As Boolean
        Get
            Return _Obsoleto
        End Get
        Set(v As Boolean)
            Asigna(_Obsoleto, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property idFicheroHTML As Integer?
        Get
            Return _idFicheroHTML
        End Get
        Set(v As Integer?)
            Asigna(_idFicheroHTML, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property idFicheroRTF As Integer?
        Get
            Return _idFicheroRTF
        End Get
        Set(v As Integer?)
            Asigna(_idFicheroRTF, v)
        End Set
    End Property

    ''' <summary>
    ''' Single-valued end of FK_capitulos_obrasversion with multiplicity One; setting it moves the
    ''' chapter into the new version's capitulos collection.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_capitulos_obrasversion", "obrasversion")> Public Property obrasversion As obrasversion
        Get
            Return Referencia(Of obrasversion)("FK_capitulos_obrasversion", "obrasversion").Value
        End Get
        Set(v As obrasversion)
            Referencia(Of obrasversion)("FK_capitulos_obrasversion", "obrasversion").Value = v
        End Set
    End Property

    ''' <summary>
    ''' First of two associations to ficheros, told apart from the other only by relationship and
    ''' role names. Value is Nothing when no file is related, and reading it loads the whole Binario
    ''' of that file.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_capitulos_ficheros", "ficheros")> Public Property ficheros As ficheros
        Get
            Return Referencia(Of ficheros)("FK_capitulos_ficheros", "ficheros").Value
        End Get
        Set(v As ficheros)
            Referencia(Of ficheros)("FK_capitulos_ficheros", "ficheros").Value = v
        End Set
    End Property

    ''' <summary>
    ''' Second association to ficheros, with role "ficheros1". Which of idFicheroHTML or
    ''' idFicheroRTF backs each association is set by the model's mapping, so check it before using
    ''' one in place of the other.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_capitulos_ficheros1", "ficheros1")> Public Property ficheros1 As ficheros
        Get
            Return Referencia(Of ficheros)("FK_capitulos_ficheros1", "ficheros1").Value
        End Get
        Set(v As ficheros)
            Referencia(Of ficheros)("FK_capitulos_ficheros1", "ficheros1").Value = v
        End Set
    End Property
End Class

''' <summary>
''' Collection entity. It is related to works, to authors and to itself through link entities, each
''' relationship carried by its own association.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="colecciones")>
Public Class colecciones
    Inherits Entidad
    ''' <summary>
    ''' idTipo is a non-null integer with no association; Codigo and Descripcion may be Nothing.
    ''' </summary>
    Private _idColeccion As Integer, _Codigo As String, _Descripcion As String, _idTipo As Integer

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idColeccion As Integer
        Get
            Return _idColeccion
        End Get
        Set(v As Integer)
            Asigna(_idColeccion, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Codigo As String
        Get
            Return _Codigo
        End Get
        Set(v As String)
            Asigna(_Codigo, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(v As String)
            Asigna(_Descripcion, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idTipo As Integer
        Get
            Return _idTipo
        End Get
        Set(v As Integer)
            Asigna(_idTipo, v)
        End Set
    End Property

    ''' <summary>
    ''' Memberships of works in this collection; each obrascolecciones points back only to its
    ''' obras, so the collection side of a membership is known here or through idColeccion.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_obrascolecciones_colecciones", "obrascolecciones")> Public ReadOnly Property obrascolecciones As EntityCollection(Of obrascolecciones)
        Get
            Return Coleccion(Of obrascolecciones)("FK_obrascolecciones_colecciones", "obrascolecciones")
        End Get
    End Property

    ''' <summary>
    ''' Author links of this collection; each autorescolecciones exposes only its autores reference.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_autorescolecciones_colecciones", "autorescolecciones")> Public ReadOnly Property autorescolecciones As EntityCollection(Of autorescolecciones)
        Get
            Return Coleccion(Of autorescolecciones)("FK_autorescolecciones_colecciones", "autorescolecciones")
        End Get
    End Property

    ''' <summary>
    ''' Only the FK_coleccionescolecciones_colecciones1 end is exposed here. The other association
    ''' between colecciones and coleccionescolecciones has no collection on this side and is reached
    ''' through coleccionescolecciones.colecciones.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_coleccionescolecciones_colecciones1", "coleccionescolecciones1")> Public ReadOnly Property coleccionescolecciones1 As EntityCollection(Of coleccionescolecciones)
        Get
            Return Coleccion(Of coleccionescolecciones)("FK_coleccionescolecciones_colecciones1", "coleccionescolecciones1")
        End Get
    End Property
End Class

''' <summary>
''' Link entity between a work and a collection, with its own key idObraColeccion, so the same pair
''' can be stored more than once unless the database forbids it.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="obrascolecciones")>
Public Class obrascolecciones
    Inherits Entidad
    ''' <summary>
    ''' Orden is a non-null integer that defaults to 0 on a new link until assigned.
    ''' </summary>
    Private _idObraColeccion As Integer, _idObra As Integer, _idColeccion As Integer, _Orden As Integer

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idObraColeccion As Integer
        Get
            Return _idObraColeccion
        End Get
        Set(v As Integer)
            Asigna(_idObraColeccion, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idObra As Integer
        Get
            Return _idObra
        End Get
        Set(v As Integer)
            Asigna(_idObra, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idColeccion As Integer
        Get
            Return _idColeccion
        End Get
        Set(v As Integer)
            Asigna(_idColeccion, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property Orden As Integer
        Get
            Return _Orden
        End Get
        Set(v As Integer)
            Asigna(_Orden, v)
        End Set
    End Property

    ''' <summary>
    ''' Single-valued end of FK_obrascolecciones_obras with multiplicity One; adding the link to an
    ''' obra's obrascolecciones collection sets this reference.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_obrascolecciones_obras", "obras")> Public Property obras As obras
        Get
            Return Referencia(Of obras)("FK_obrascolecciones_obras", "obras").Value
        End Get
        Set(v As obras)
            Referencia(Of obras)("FK_obrascolecciones_obras", "obras").Value = v
        End Set
    End Property
End Class

''' <summary>
''' Link between an author and a collection. Only its author end has a navigation property here; the
''' collection end is reached from colecciones.autorescolecciones.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="autorescolecciones")>
Public Class autorescolecciones
    Inherits Entidad
    Private _idAutorColeccion As Integer, _idAutor As Integer, _idColeccion As Integer

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idAutorColeccion As Integer
        Get
            Return _idAutorColeccion
        End Get
        Set(v As Integer)
            Asigna(_idAutorColeccion, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idAutor As Integer
        Get
            Return _idAutor
        End Get
        Set(v As Integer)
            Asigna(_idAutor, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idColeccion As Integer
        Get
            Return _idColeccion
        End Get
        Set(v As Integer)
            Asigna(_idColeccion, v)
        End Set
    End Property

    ''' <summary>
    ''' Single-valued end of FK_autorescolecciones_autores. autores has no matching collection, so
    ''' setting this only updates this link's side.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_autorescolecciones_autores", "autores")> Public Property autores As autores
        Get
            Return Referencia(Of autores)("FK_autorescolecciones_autores", "autores").Value
        End Get
        Set(v As autores)
            Referencia(Of autores)("FK_autorescolecciones_autores", "autores").Value = v
        End Set
    End Property
End Class

''' <summary>
''' Link entity relating two colecciones rows through the two associations declared for it. Only one
''' of them has a navigation property on this class.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="coleccionescolecciones")>
Public Class coleccionescolecciones
    Inherits Entidad
    ''' <summary>
    ''' idColeccionPadre and idColeccionHijo are both non-null; which one each association uses is
    ''' decided by the model's mapping, not by these names.
    ''' </summary>
    Private _idColeccionColeccion As Integer, _idColeccionPadre As Integer, _idColeccionHijo As Integer

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idColeccionColeccion As Integer
        Get
            Return _idColeccionColeccion
        End Get
        Set(v As Integer)
            Asigna(_idColeccionColeccion, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idColeccionPadre As Integer
        Get
            Return _idColeccionPadre
        End Get
        Set(v As Integer)
            Asigna(_idColeccionPadre, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idColeccionHijo As Integer
        Get
            Return _idColeccionHijo
        End Get
        Set(v As Integer)
            Asigna(_idColeccionHijo, v)
        End Set
    End Property

    ''' <summary>
    ''' Single-valued end of FK_coleccionescolecciones_colecciones; the association named with a
    ''' trailing 1 has no reference property on this class.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_coleccionescolecciones_colecciones", "colecciones")> Public Property colecciones As colecciones
        Get
            Return Referencia(Of colecciones)("FK_coleccionescolecciones_colecciones", "colecciones").Value
        End Get
        Set(v As colecciones)
            Referencia(Of colecciones)("FK_coleccionescolecciones_colecciones", "colecciones").Value = v
        End Set
    End Property
End Class

''' <summary>
''' Genre row owned by one work; it has no navigation properties, so it is reached through
''' obras.generos or the generos set.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="generos")>
Public Class generos
    Inherits Entidad
    ''' <summary>
    ''' idGenero is a plain integer with no association, so nothing in the model ties it to another
    ''' entity.
    ''' </summary>
    Private _idGeneros As Integer, _idObra As Integer, _idGenero As Integer

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idGeneros As Integer
        Get
            Return _idGeneros
        End Get
        Set(v As Integer)
            Asigna(_idGeneros, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idObra As Integer
        Get
            Return _idObra
        End Get
        Set(v As Integer)
            Asigna(_idObra, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idGenero As Integer
        Get
            Return _idGenero
        End Get
        Set(v As Integer)
            Asigna(_idGenero, v)
        End Set
    End Property
End Class

''' <summary>
''' External link of an author. It has no reference property, so its author is known from idAutor or
''' from the autores.enlacesexternosautores collection that holds it.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="enlacesexternosautores")>
Public Class enlacesexternosautores
    Inherits Entidad
    Private _idEnlaceExternoAutor As Integer, _idAutor As Integer, _Url As String

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idEnlaceExternoAutor As Integer
        Get
            Return _idEnlaceExternoAutor
        End Get
        Set(v As Integer)
            Asigna(_idEnlaceExternoAutor, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idAutor As Integer
        Get
            Return _idAutor
        End Get
        Set(v As Integer)
            Asigna(_idAutor, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Url As String
        Get
            Return _Url
        End Get
        Set(v As String)
            Asigna(_Url, v)
        End Set
    End Property
End Class

''' <summary>
''' File entity. It has no navigation back to capitulos, so the chapters using a file must be found
''' by querying capitulos.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="ficheros")>
Public Class ficheros
    Inherits Entidad
    Private _idFichero As Integer, _Binario As Byte()

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idFichero As Integer
        Get
            Return _idFichero
        End Get
        Set(v As Integer)
            Asigna(_idFichero, v)
        End Set
    End Property

    ''' <summary>
    ''' The whole array is read with the entity and compared by reference in Asigna. Replacing it
    ''' with a new array is saved; changing bytes inside the current array is not reported, so it is
    ''' not saved.
    ''' </summary>
    <EdmScalarProperty> Public Property Binario As Byte()
        Get
            Return _Binario
        End Get
        Set(v As Byte())
            Asigna(_Binario, v)
        End Set
    End Property
End Class

''' <summary>
''' Enumeration value. It belongs to exactly one gruposenumeraciones and is the optional end of
''' FK_usuarios_enumeraciones on usuarios.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="enumeraciones")>
Public Class enumeraciones
    Inherits Entidad
    ''' <summary>
    ''' Codigo is required; ValorAlfabetico1, ValorAlfabeticoLargo and ValorNumerico are optional,
    ''' with ValorNumerico Nothing rather than 0 when absent.
    ''' </summary>
    Private _idEnumeracion As Integer, _idGrupoEnumeracion As Integer, _Codigo As String, _Descripcion As String, _ValorAlfabetico1 As String, _ValorAlfabeticoLargo As String, _ValorNumerico As Integer?

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idEnumeracion As Integer
        Get
            Return _idEnumeracion
        End Get
        Set(v As Integer)
            Asigna(_idEnumeracion, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idGrupoEnumeracion As Integer
        Get
            Return _idGrupoEnumeracion
        End Get
        Set(v As Integer)
            Asigna(_idGrupoEnumeracion, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property Codigo As String
        Get
            Return _Codigo
        End Get
        Set(v As String)
            Asigna(_Codigo, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(v As String)
            Asigna(_Descripcion, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property ValorAlfabetico1 As String
        Get
            Return _ValorAlfabetico1
        End Get
        Set(v As String)
            Asigna(_ValorAlfabetico1, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property ValorAlfabeticoLargo As String
        Get
            Return _ValorAlfabeticoLargo
        End Get
        Set(v As String)
            Asigna(_ValorAlfabeticoLargo, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property ValorNumerico As Integer?
        Get
            Return _ValorNumerico
        End Get
        Set(v As Integer?)
            Asigna(_ValorNumerico, v)
        End Set
    End Property

    ''' <summary>
    ''' Single-valued end of FK_enumeraciones_gruposenumeraciones with multiplicity One; setting it
    ''' moves this value between groups' enumeraciones collections.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_enumeraciones_gruposenumeraciones", "gruposenumeraciones")> Public Property gruposenumeraciones As gruposenumeraciones
        Get
            Return Referencia(Of gruposenumeraciones)("FK_enumeraciones_gruposenumeraciones", "gruposenumeraciones").Value
        End Get
        Set(v As gruposenumeraciones)
            Referencia(Of gruposenumeraciones)("FK_enumeraciones_gruposenumeraciones", "gruposenumeraciones").Value = v
        End Set
    End Property
End Class

''' <summary>
''' Group of enumeration values. Oculto is a non-null Boolean that starts False on a new group.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="gruposenumeraciones")>
Public Class gruposenumeraciones
    Inherits Entidad
    Private _idGrupoEnumeracion As Integer, _Grupo As String, _Descripcion As String, _Oculto As Boolean

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idGrupoEnumeracion As Integer
        Get
            Return _idGrupoEnumeracion
        End Get
        Set(v As Integer)
            Asigna(_idGrupoEnumeracion, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property Grupo As String
        Get
            Return _Grupo
        End Get
        Set(v As String)
            Asigna(_Grupo, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(v As String)
            Asigna(_Descripcion, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property Oculto As Boolean
        Get
            Return _Oculto
        End Get
        Set(v As Boolean)
            Asigna(_Oculto, v)
        End Set
    End Property

    ''' <summary>
    ''' Values of this group; adding one here sets its gruposenumeraciones reference to this group.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_enumeraciones_gruposenumeraciones", "enumeraciones")> Public ReadOnly Property enumeraciones As EntityCollection(Of enumeraciones)
        Get
            Return Coleccion(Of enumeraciones)("FK_enumeraciones_gruposenumeraciones", "enumeraciones")
        End Get
    End Property
End Class

''' <summary>
''' Event entity with no associations. idAutor, idObra and idColeccion are plain nullable integers,
''' so EF neither keeps them consistent with other entities nor offers navigation to them.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="eventos")>
Public Class eventos
    Inherits Entidad
    ''' <summary>
    ''' Accion here is Integer? while menus.Accion is a required String; the two fields are
    ''' unrelated in the model.
    ''' </summary>
    Private _idEventos As Integer, _Descripcion As String, _Accion As Integer?, _idAutor As Integer?, _idObra As Integer?, _idColeccion As Integer?, _Url As String

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idEventos As Integer
        Get
            Return _idEventos
        End Get
        Set(v As Integer)
            Asigna(_idEventos, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(v As String)
            Asigna(_Descripcion, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Accion As Integer?
        Get
            Return _Accion
        End Get
        Set(v As Integer?)
            Asigna(_Accion, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property idAutor As Integer?
        Get
            Return _idAutor
        End Get
        Set(v As Integer?)
            Asigna(_idAutor, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property idObra As Integer?
        Get
            Return _idObra
        End Get
        Set(v As Integer?)
            Asigna(_idObra, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property idColeccion As Integer?
        Get
            Return _idColeccion
        End Get
        Set(v As Integer?)
            Asigna(_idColeccion, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Url As String
        Get
            Return _Url
        End Get
        Set(v As String)
            Asigna(_Url, v)
        End Set
    End Property
End Class

''' <summary>
''' Menu entry. idMenuPadre, idGrupoMenu and idPermiso are nullable integers without associations,
''' so a menu tree is built by matching idMenuPadre to idMenus in code or queries.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="menus")>
Public Class menus
    Inherits Entidad
    ''' <summary>
    ''' Texto and Accion are required strings; MostrarEnPanel and Orden are non-null and start as
    ''' False and 0.
    ''' </summary>
    Private _idMenus As Integer, _idMenuPadre As Integer?, _idGrupoMenu As Integer?, _Texto As String, _Accion As String, _MostrarEnPanel As Boolean, _Orden As Integer, _idPermiso As Integer?

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idMenus As Integer
        Get
            Return _idMenus
        End Get
        Set(v As Integer)
            Asigna(_idMenus, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property idMenuPadre As Integer?
        Get
            Return _idMenuPadre
        End Get
        Set(v As Integer?)
            Asigna(_idMenuPadre, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property idGrupoMenu As Integer?
        Get
            Return _idGrupoMenu
        End Get
        Set(v As Integer?)
            Asigna(_idGrupoMenu, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property Texto As String
        Get
            Return _Texto
        End Get
        Set(v As String)
            Asigna(_Texto, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property Accion As String
        Get
            Return _Accion
        End Get
        Set(v As String)
            Asigna(_Accion, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property MostrarEnPanel As Boolean
        Get
            Return _MostrarEnPanel
        End Get
        Set(v As Boolean)
            Asigna(_MostrarEnPanel, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property Orden As Integer
        Get
            Return _Orden
        End Get
        Set(v As Integer)
            Asigna(_Orden, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property idPermiso As Integer?
        Get
            Return _idPermiso
        End Get
        Set(v As Integer?)
            Asigna(_idPermiso, v)
        End Set
    End Property
End Class

''' <summary>
''' Menu group with only a key and a description; no association links it to menus or
''' gruposusuarios.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="gruposmenus")>
Public Class gruposmenus
    Inherits Entidad
    Private _idGrupoMenu As Integer, _Descripcion As String

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idGrupoMenu As Integer
        Get
            Return _idGrupoMenu
        End Get
        Set(v As Integer)
            Asigna(_idGrupoMenu, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(v As String)
            Asigna(_Descripcion, v)
        End Set
    End Property
End Class

''' <summary>
''' User entity. It must relate to one gruposusuarios and may relate to one enumeraciones, through
''' two separate associations.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="usuarios")>
Public Class usuarios
    Inherits Entidad
    ''' <summary>
    ''' idGrupo and idGrupobd are both non-null integers; idTema is optional.
    ''' </summary>
    Private _idUsuario As Integer, _Usuario As String, _SHA1Passwd As String, _Nombre As String, _idGrupo As Integer, _idGrupobd As Integer, _idTema As Integer?

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idUsuario As Integer
        Get
            Return _idUsuario
        End Get
        Set(v As Integer)
            Asigna(_idUsuario, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property Usuario As String
        Get
            Return _Usuario
        End Get
        Set(v As String)
            Asigna(_Usuario, v)
        End Set
    End Property

    ''' <summary>
    ''' Stored as given. Asigna compares strings ordinally and case-sensitively, so writing the same
    ''' text again is not a change, but the same hash in different letter case is.
    ''' </summary>
    <EdmScalarProperty(IsNullable:=False)> Public Property SHA1Passwd As String
        Get
            Return _SHA1Passwd
        End Get
        Set(v As String)
            Asigna(_SHA1Passwd, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Nombre As String
        Get
            Return _Nombre
        End Get
        Set(v As String)
            Asigna(_Nombre, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idGrupo As Integer
        Get
            Return _idGrupo
        End Get
        Set(v As Integer)
            Asigna(_idGrupo, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idGrupobd As Integer
        Get
            Return _idGrupobd
        End Get
        Set(v As Integer)
            Asigna(_idGrupobd, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property idTema As Integer?
        Get
            Return _idTema
        End Get
        Set(v As Integer?)
            Asigna(_idTema, v)
        End Set
    End Property

    ''' <summary>
    ''' Single-valued end of FK_usuarios_gruposusuarios with multiplicity One; setting it moves the
    ''' user between groups' usuarios collections.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_usuarios_gruposusuarios", "gruposusuarios")> Public Property gruposusuarios As gruposusuarios
        Get
            Return Referencia(Of gruposusuarios)("FK_usuarios_gruposusuarios", "gruposusuarios").Value
        End Get
        Set(v As gruposusuarios)
            Referencia(Of gruposusuarios)("FK_usuarios_gruposusuarios", "gruposusuarios").Value = v
        End Set
    End Property

    ''' <summary>
    ''' ZeroOrOne end, so Value may be Nothing for a user with no related enumeraciones entry.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_usuarios_enumeraciones", "enumeraciones")> Public Property enumeraciones As enumeraciones
        Get
            Return Referencia(Of enumeraciones)("FK_usuarios_enumeraciones", "enumeraciones").Value
        End Get
        Set(v As enumeraciones)
            Referencia(Of enumeraciones)("FK_usuarios_enumeraciones", "enumeraciones").Value = v
        End Set
    End Property
End Class

''' <summary>
''' User group. idGrupoMenu is a required integer but has no association to gruposmenus.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="gruposusuarios")>
Public Class gruposusuarios
    Inherits Entidad
    Private _idGrupo As Integer, _Descripcion As String, _idGrupoMenu As Integer

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idGrupo As Integer
        Get
            Return _idGrupo
        End Get
        Set(v As Integer)
            Asigna(_idGrupo, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(v As String)
            Asigna(_Descripcion, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idGrupoMenu As Integer
        Get
            Return _idGrupoMenu
        End Get
        Set(v As Integer)
            Asigna(_idGrupoMenu, v)
        End Set
    End Property

    ''' <summary>
    ''' Users of this group; adding one here sets that user's gruposusuarios reference.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_usuarios_gruposusuarios", "usuarios")> Public ReadOnly Property usuarios As EntityCollection(Of usuarios)
        Get
            Return Coleccion(Of usuarios)("FK_usuarios_gruposusuarios", "usuarios")
        End Get
    End Property
End Class

''' <summary>
''' Permission entity, the one-side parent of both user grants and group grants.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="permisos")>
Public Class permisos
    Inherits Entidad
    ''' <summary>
    ''' CodigoPermiso is required; Descripcion may be Nothing.
    ''' </summary>
    Private _idPermiso As Integer, _CodigoPermiso As String, _Descripcion As String

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idPermiso As Integer
        Get
            Return _idPermiso
        End Get
        Set(v As Integer)
            Asigna(_idPermiso, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property CodigoPermiso As String
        Get
            Return _CodigoPermiso
        End Get
        Set(v As String)
            Asigna(_CodigoPermiso, v)
        End Set
    End Property

    <EdmScalarProperty> Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(v As String)
            Asigna(_Descripcion, v)
        End Set
    End Property

    ''' <summary>
    ''' Per-user grants of this permission; each one points back through its permisos reference.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_autorizacionesusuarios_permisos", "autorizacionesusuarios")> Public ReadOnly Property autorizacionesusuarios As EntityCollection(Of autorizacionesusuarios)
        Get
            Return Coleccion(Of autorizacionesusuarios)("FK_autorizacionesusuarios_permisos", "autorizacionesusuarios")
        End Get
    End Property

    ''' <summary>
    ''' Per-group grants of this permission; adding to this collection sets each grant's permisos
    ''' reference.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_autorizacionesgrupos_permisos", "autorizacionesgrupos")> Public ReadOnly Property autorizacionesgrupos As EntityCollection(Of autorizacionesgrupos)
        Get
            Return Coleccion(Of autorizacionesgrupos)("FK_autorizacionesgrupos_permisos", "autorizacionesgrupos")
        End Get
    End Property
End Class

''' <summary>
''' Grant of one permission to one user, held as six separate Boolean flags.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="autorizacionesusuarios")>
Public Class autorizacionesusuarios
    Inherits Entidad
    ''' <summary>
    ''' All six flags are non-null Booleans and start False on a new instance, so a new grant allows
    ''' nothing until flags are set.
    ''' </summary>
    Private _idAutorizacionUsuario As Integer, _idPermiso As Integer, _idUsuario As Integer, _PermitirConsultas As Boolean, _PermitirNuevos As Boolean, _PermitirModificaciones As Boolean, _PermitirEliminaciones As Boolean, _OtrosPermisos As Boolean, _PermitirImpresiones As Boolean

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idAutorizacionUsuario As Integer
        Get
            Return _idAutorizacionUsuario
        End Get
        Set(v As Integer)
            Asigna(_idAutorizacionUsuario, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idPermiso As Integer
        Get
            Return _idPermiso
        End Get
        Set(v As Integer)
            Asigna(_idPermiso, v)
        End Set
    End Property

    ''' <summary>
    ''' Plain required integer with no association to usuarios, so EF does not check or fix it up.
    ''' </summary>
    <EdmScalarProperty(IsNullable:=False)> Public Property idUsuario As Integer
        Get
            Return _idUsuario
        End Get
        Set(v As Integer)
            Asigna(_idUsuario, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property PermitirConsultas As Boolean
        Get
            Return _PermitirConsultas
        End Get
        Set(v As Boolean)
            Asigna(_PermitirConsultas, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property PermitirNuevos As Boolean
        Get
            Return _PermitirNuevos
        End Get
        Set(v As Boolean)
            Asigna(_PermitirNuevos, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property PermitirModificaciones As Boolean
        Get
            Return _PermitirModificaciones
        End Get
        Set(v As Boolean)
            Asigna(_PermitirModificaciones, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property PermitirEliminaciones As Boolean
        Get
            Return _PermitirEliminaciones
        End Get
        Set(v As Boolean)
            Asigna(_PermitirEliminaciones, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property OtrosPermisos As Boolean
        Get
            Return _OtrosPermisos
        End Get
        Set(v As Boolean)
            Asigna(_OtrosPermisos, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property PermitirImpresiones As Boolean
        Get
            Return _PermitirImpresiones
        End Get
        Set(v As Boolean)
            Asigna(_PermitirImpresiones, v)
        End Set
    End Property

    ''' <summary>
    ''' Single-valued end of FK_autorizacionesusuarios_permisos with multiplicity One; setting it
    ''' moves the grant between permissions' autorizacionesusuarios collections.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_autorizacionesusuarios_permisos", "permisos")> Public Property permisos As permisos
        Get
            Return Referencia(Of permisos)("FK_autorizacionesusuarios_permisos", "permisos").Value
        End Get
        Set(v As permisos)
            Referencia(Of permisos)("FK_autorizacionesusuarios_permisos", "permisos").Value = v
        End Set
    End Property
End Class

''' <summary>
''' Grant of one permission to a user group, with the same six flags as autorizacionesusuarios.
''' </summary>
<EdmEntityType(NamespaceName:=Entidad.NS, Name:="autorizacionesgrupos")>
Public Class autorizacionesgrupos
    Inherits Entidad
    ''' <summary>
    ''' As with user grants, all six flags default to False on a new instance.
    ''' </summary>
    Private _idAutorizacionGrupo As Integer, _idPermiso As Integer, _idGrupo As Integer, _PermitirConsultas As Boolean, _PermitirNuevos As Boolean, _PermitirModificaciones As Boolean, _PermitirEliminaciones As Boolean, _OtrosPermisos As Boolean, _PermitirImpresiones As Boolean

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> Public Property idAutorizacionGrupo As Integer
        Get
            Return _idAutorizacionGrupo
        End Get
        Set(v As Integer)
            Asigna(_idAutorizacionGrupo, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property idPermiso As Integer
        Get
            Return _idPermiso
        End Get
        Set(v As Integer)
            Asigna(_idPermiso, v)
        End Set
    End Property

    ''' <summary>
    ''' Plain required integer with no association to gruposusuarios, so the group is matched by
    ''' value.
    ''' </summary>
    <EdmScalarProperty(IsNullable:=False)> Public Property idGrupo As Integer
        Get
            Return _idGrupo
        End Get
        Set(v As Integer)
            Asigna(_idGrupo, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property PermitirConsultas As Boolean
        Get
            Return _PermitirConsultas
        End Get
        Set(v As Boolean)
            Asigna(_PermitirConsultas, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property PermitirNuevos As Boolean
        Get
            Return _PermitirNuevos
        End Get
        Set(v As Boolean)
            Asigna(_PermitirNuevos, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property PermitirModificaciones As Boolean
        Get
            Return _PermitirModificaciones
        End Get
        Set(v As Boolean)
            Asigna(_PermitirModificaciones, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property PermitirEliminaciones As Boolean
        Get
            Return _PermitirEliminaciones
        End Get
        Set(v As Boolean)
            Asigna(_PermitirEliminaciones, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property OtrosPermisos As Boolean
        Get
            Return _OtrosPermisos
        End Get
        Set(v As Boolean)
            Asigna(_OtrosPermisos, v)
        End Set
    End Property

    <EdmScalarProperty(IsNullable:=False)> Public Property PermitirImpresiones As Boolean
        Get
            Return _PermitirImpresiones
        End Get
        Set(v As Boolean)
            Asigna(_PermitirImpresiones, v)
        End Set
    End Property

    ''' <summary>
    ''' Single-valued end of FK_autorizacionesgrupos_permisos with multiplicity One; setting it
    ''' moves the grant into the new permission's autorizacionesgrupos collection.
    ''' </summary>
    <EdmRelationshipNavigationProperty(NS, "FK_autorizacionesgrupos_permisos", "permisos")> Public Property permisos As permisos
        Get
            Return Referencia(Of permisos)("FK_autorizacionesgrupos_permisos", "permisos").Value
        End Get
        Set(v As permisos)
            Referencia(Of permisos)("FK_autorizacionesgrupos_permisos", "permisos").Value = v
        End Set
    End Property
End Class
