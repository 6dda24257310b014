''' <summary>
''' Edits one permission record together with two grids of its group and user authorizations. The
''' host `ApCabLin` supplies itself through `EstableceApCabLin` and gets the context from
''' `ObtieneContexto`, which sets `bd`; every other member reads `bd` or `apCL`, so those two calls
''' must come first. `ObtieneDataContext` loads the record by id, or creates one when no id is
''' given, and binds both authorization grids to that record's collections.
''' `EstableceOrigenDatosAuxiliares` fills the group and user pickers, and the tab title is taken
''' from the record's code. New authorization rows start with all five flags false, so a row grants
''' nothing until a flag is ticked.
''' </summary>
Public Class ucPermiso
    Implements tsWPF.IApCabLin

    Private bd As bdMiroLia.miroliaEntities


    ReadOnly Property Titulo As String Implements tsWPF.IApCabLin.Titulo
        Get
            Titulo = "Permiso"
        End Get
    End Property

    ReadOnly Property CampoIndice As String Implements tsWPF.IApCabLin.CampoIndice
        Get
            CampoIndice = "idPermiso"
        End Get
    End Property

    ReadOnly Property NombreTablaBase As String Implements tsWPF.IApCabLin.NombreTablaBase
        Get
            NombreTablaBase = "permisos"
        End Get
    End Property

    Private WithEvents apCL As tsWPF.ApCabLin

    Public Sub EstableceApCabLin(ApCabLin As tsWPF.ApCabLin) Implements tsWPF.IApCabLin.EstableceApCabLin
        Me.apCL = ApCabLin
    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements tsWPF.IApCabLin.ObtieneContexto
        ' A fresh context on the first database of the connection replaces any earlier `bd`.
        bd = bdMiroLia.Utilidades.NuevaConexion(dcn.BasesDatos.Item(0))
        Return bd
    End Function

    Private Sub tvAutorizacionesGrupos_InitNewRow(sender As Object, e As DevExpress.Xpf.Grid.InitNewRowEventArgs) Handles tvAutorizacionesGrupos.InitNewRow
        ' These five column names must match the authorization fields; the user grid handler below
        ' sets the same five and has to be kept in step.
        AutorizacionesGruposGridControl.SetCellValue(e.RowHandle, "PermitirConsultas", False)
        AutorizacionesGruposGridControl.SetCellValue(e.RowHandle, "PermitirNuevos", False)
        AutorizacionesGruposGridControl.SetCellValue(e.RowHandle, "PermitirModificaciones", False)
        AutorizacionesGruposGridControl.SetCellValue(e.RowHandle, "PermitirEliminaciones", False)
        AutorizacionesGruposGridControl.SetCellValue(e.RowHandle, "OtrosPermisos", False)
    End Sub

    Private Sub tvAutorizacionesUsuarios_InitNewRow(sender As Object, e As DevExpress.Xpf.Grid.InitNewRowEventArgs) Handles tvAutorizacionesUsuarios.InitNewRow
        AutorizacionesUsuariosGridControl.SetCellValue(e.RowHandle, "PermitirConsultas", False)
        AutorizacionesUsuariosGridControl.SetCellValue(e.RowHandle, "PermitirNuevos", False)
        AutorizacionesUsuariosGridControl.SetCellValue(e.RowHandle, "PermitirModificaciones", False)
        AutorizacionesUsuariosGridControl.SetCellValue(e.RowHandle, "PermitirEliminaciones", False)
        AutorizacionesUsuariosGridControl.SetCellValue(e.RowHandle, "OtrosPermisos", False)
    End Sub

    Public Function ObtienePermisos() As tsWPF.Permisos Implements tsWPF.IApCabLin.ObtienePermisos
        ' The rights are looked up for the permission key `"AP.PERMISOS"` and the session's
        ' current user.
        Return Comun.ObtienePermisos(bd, "AP.PERMISOS", apCL.dsc.idUsuario)
    End Function

    Public Function ObtieneTituloPestaña() As String Implements tsWPF.IApCabLin.ObtieneTituloPestaña
        ' The cast assumes the host's `DataContext` is the `permisos` object returned by
        ' `ObtieneDataContext`.
        Dim reg = CType(apCL.DataContext, bdMiroLia.permisos)
        Return reg.CodigoPermiso
    End Function

    Public Sub EstableceOrigenDatosAuxiliares() Implements tsWPF.IApCabLin.EstableceOrigenDatosAuxiliares
        ' `ToList` loads every group and every user into memory as the picker choices.
        cbGrupo.ItemsSource = bd.gruposusuarios.ToList
        cbUsuario.ItemsSource = bd.usuarios.ToList
    End Sub

    Public Function ObtieneDataContext(ValorCampoIndice As Object) As Object Implements tsWPF.IApCabLin.ObtieneDataContext
        Dim r As bdMiroLia.permisos
        ' A `Nothing` index value means a new record; the new `permisos` object is created here
        ' but is not added to `bd` in this method.
        If ValorCampoIndice Is Nothing Then
            r = New bdMiroLia.permisos
        Else
            ' `CInt` throws if the index value cannot be converted to an integer.
            Dim idPermiso As Integer = CInt(ValorCampoIndice)
            ' `First` throws when no row matches; for example, id 7 with no permission 7 stored
            ' raises an exception instead of returning `Nothing`.
            r = (From reg In bd.permisos Select reg Where reg.idPermiso = idPermiso).First
        End If
        ' The grids show the record's own authorization collections, so they list and edit only
        ' that permission's entries.
        AutorizacionesGruposGridControl.ItemsSource = r.autorizacionesgrupos
        AutorizacionesUsuariosGridControl.ItemsSource = r.autorizacionesusuarios
        ' The record is returned so the host can use it as `DataContext`, which
        ' `ObtieneTituloPestaña` later casts back.
        ObtieneDataContext = r
    End Function

End Class
