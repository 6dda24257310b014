' Edits one event record inside the generic header/line host ApCabLin through the IApCabLin
' contract. The host passes itself in through EstableceApCabLin, then ObtieneContexto opens the
' entity context kept in bd, which the permission lookup, the auxiliary lists and
' ObtieneDataContext all query, so it must be obtained before them. An event points to one target
' (author, work, collection or URL). Radio buttons enable the matching field and clear the fields
' of targets that are not checked, and before saving Accion is set from whichever target is
' filled.
Imports bdMiroLia
Imports tsWPF
Imports System.Data.Objects
Imports tsl5.Datos
Imports System.Data.Entity
Imports System.Windows

Public Class ucEvento

    Implements IApCabLin

    Private WithEvents apCL As ApCabLin

    Friend accion As Integer?

    ''' <summary>
    ''' Stays False until ObtieneDataContext finishes, so the radio handlers ignore the Checked
    ''' events raised while that method is still setting the buttons for a loaded record.
    ''' </summary>
    Private DataContextEstablecido As Boolean

#Region "Propiedades exigidas por IApCabLin"
    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Evento"
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idEventos"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "eventos"
        End Get
    End Property
#End Region

#Region "Métodos exigidos por IApCabLin"

    Private bd As miroliaEntities

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        apCL = ApCabLin
    End Sub

    Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApCabLin.ObtieneContexto
        ' Only the first database in the connection data is used; the context is kept in bd for
        ' every later query in this control.
        bd = Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApCabLin.ObtienePermisos
        ' Permissions are looked up under the key "AP.EVENTOS" for the host's current user.
        Return Comun.ObtienePermisos(bd, "AP.EVENTOS", apCL.dsc.idUsuario)
    End Function

    Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        ' Casts the host's DataContext to the entity, so this assumes ObtieneDataContext has
        ' already supplied it.
        Dim ev As eventos = apCL.DataContext
        Return ev.Descripcion
    End Function

    Public Sub EstableceOrigenDatosAuxiliares() Implements IApCabLin.EstableceOrigenDatosAuxiliares

        ' Works are sorted by their author's OrdenListado, then by title, and each row shows the
        ' title followed by that value.
        Dim l = From o In bd.obras
                Order By o.autores.OrdenListado, o.TituloOriginal
                Select o, Descripcion = o.TituloOriginal & " - " & o.autores.OrdenListado

        ' Rows are anonymous objects wrapping the entity in o, hence ValueMember "o.idObras" in the
        ' XAML.
        leObra.ItemsSource = l.ToList()

        ' Both lists are materialised with ToList, so the combos hold fixed lists instead of live
        ' queries.
        leAutor.ItemsSource = (From c In bd.autores Select c Order By c.OrdenListado).ToList
        leColeccion.ItemsSource = (From c In bd.colecciones Select c Order By c.Descripcion).ToList

    End Sub

    Function ObtieneDataContext(ValorCampoIndice As Object) As Object Implements IApCabLin.ObtieneDataContext
        Dim ev As eventos
        ' Nothing as the key value means a new record, which starts with no target selected.
        If ValorCampoIndice Is Nothing Then
            ev = New eventos
            If ev.Accion IsNot Nothing Then
                ev.Accion = ev.Accion
            End If
        Else
            Dim idEvento As Integer = ValorCampoIndice
            ' First throws if no event with that id exists.
            ev = (From a In bd.eventos Where a.idEventos = idEvento).First
            ' Each target id that is set checks its radio button and enables its field; the
            ' handlers skip these events because the flag is still False.
            If ev.idAutor IsNot Nothing Then
                rbIrAutor.IsChecked = True
                liAutor.IsEnabled = True
            End If
            If ev.idObra IsNot Nothing Then
                rbIrObra.IsChecked = True
                liObra.IsEnabled = True
            End If
            If ev.idColeccion IsNot Nothing Then
                rbIrColeccion.IsChecked = True
                liColeccion.IsEnabled = True
            End If
            ' Any author, work or collection target disables the URL field.
            If ev.idAutor IsNot Nothing Or ev.idObra IsNot Nothing Or ev.idColeccion IsNot Nothing Then
                liURL.IsEnabled = False
            End If
        End If

        DataContextEstablecido = True
        Return ev
    End Function

    Private Sub apCL_EstadoCambiado(EstadoAnterior As EstadosCablin, EstadoNuevo As EstadosCablin) Handles apCL.EstadoCambiado
        Select Case EstadoNuevo

            Case EstadosCablin.Visualizar
        End Select
    End Sub

    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesGuardar
        Dim ev As eventos = apCL.DataContext

        ' The checks run in a fixed order, so when several targets are filled the last one wins;
        ' for example an event with both idObra and a Url is saved with the ACCION.IRAURL code.
        ' First throws if an enumeration code is missing, and in Visual Basic a Nothing Url
        ' compares equal to "".
        If ev.idAutor IsNot Nothing Then ev.Accion = (From x In bd.enumeraciones Where x.Codigo = "ACCION.IRAAUTOR").First.idEnumeracion
        If ev.idObra IsNot Nothing Then ev.Accion = (From x In bd.enumeraciones Where x.Codigo = "ACCION.IRAOBRA").First.idEnumeracion
        If ev.idColeccion IsNot Nothing Then ev.Accion = (From x In bd.enumeraciones Where x.Codigo = "ACCION.IRACOLECCION").First.idEnumeracion
        If ev.Url <> "" Then ev.Accion = (From x In bd.enumeraciones Where x.Codigo = "ACCION.IRAURL").First.idEnumeracion

    End Sub

#End Region

    Private Sub rbIrAURL_Checked(sender As Object, e As RoutedEventArgs)
        If DataContextEstablecido Then
            Dim ev As eventos = apCL.DataContext
            ' Unchecking a target clears its value on the entity, so AntesGuardar sees only the
            ' target still selected; the three handlers below follow the same pattern.
            If Not rbIrAURL.IsChecked Then
                ev.Url = ""
            End If
            liURL.IsEnabled = rbIrAURL.IsChecked
        End If
    End Sub

    Private Sub rbIrAutor_Checked(sender As Object, e As RoutedEventArgs)
        If DataContextEstablecido Then
            Dim ev As eventos = apCL.DataContext
            If Not rbIrAutor.IsChecked Then
                ev.idAutor = Nothing
            End If
            liAutor.IsEnabled = rbIrAutor.IsChecked
        End If
    End Sub

    Private Sub rbIrObra_Checked(sender As Object, e As RoutedEventArgs)
        If DataContextEstablecido Then
            Dim ev As eventos = apCL.DataContext
            If Not rbIrObra.IsChecked Then
                ev.idObra = Nothing
            End If
            liObra.IsEnabled = rbIrObra.IsChecked
        End If
    End Sub

    Private Sub rbIrColeccion_Checked(sender As Object, e As RoutedEventArgs)
        If DataContextEstablecido Then
            Dim ev As eventos = apCL.DataContext
            If Not rbIrColeccion.IsChecked Then
                ev.idColeccion = Nothing
            End If
            liColeccion.IsEnabled = rbIrColeccion.IsChecked
        End If
    End Sub

End Class
