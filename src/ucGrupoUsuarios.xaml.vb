Imports tsl5.Datos, tsWPF
Imports bdMiroLia

Public Class ucGrupoUsuarios
    Implements IApCabLin



    '''<value>Devuelve el texto que se colocará como primera línea del titulo de la pestaña (De color negro normal)</value>
    ReadOnly Property Titulo As String Implements tsWPF.IApCabLin.Titulo
        Get
            Return "GrupoUsuarios"
        End Get
    End Property
    ReadOnly Property CampoIndice As String Implements tsWPF.IApCabLin.CampoIndice
        Get
            ' Must match the key read in ObtieneDataContext.
            Return "idGrupo"
        End Get
    End Property
    ReadOnly Property NombreTablaBase As String Implements tsWPF.IApCabLin.NombreTablaBase
        Get

            Return "gruposusuarios"
        End Get
    End Property

    Public Sub EstableceApCabLin(ByVal ApCabLin As tsWPF.ApCabLin) Implements tsWPF.IApCabLin.EstableceApCabLin

        'fijamos el apCabLin con el que se comporta el Control-ModeloDatos.
        apCL = ApCabLin


    End Sub

    Private WithEvents apCL As ApCabLin
    Private Sub apCL_ValidarControl(sender As Object, e As DevExpress.Xpf.Editors.ValidationEventArgs, ByRef ev As ErrorValidacion, ByRef ValorOriginalCambiado As Object) Handles apCL.ValidarControl

        'Recuperamos la Propertyts
        Dim ts As PropiedadesTS = sender.parent.propiedadests

        If ts IsNot Nothing Then

            Dim gru = CType(apCL.DataContext, gruposusuarios)

            Select Case ts.NombreCampo.ToLower()

            End Select

        End If

    End Sub


    Dim bd As miroliaEntities

    Public Function ObtieneContexto(ByVal dcn As DatosConexionCliente) As System.Data.Objects.ObjectContext Implements tsWPF.IApCabLin.ObtieneContexto


        '  'Con cada ApCabLin implementado tendremos esto, del estilo
        bd = bdMiroLia.Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    Public Function ObtienePermisos() As tsWPF.Permisos Implements tsWPF.IApCabLin.ObtienePermisos
        ' Depends on bd from ObtieneContexto and on apCL from EstableceApCabLin, so both must be
        ' set before permissions are asked for.
        Return Comun.ObtienePermisos(bd, "AP.GRUPOUSUARIOS", apCL.dsc.idUsuario)
    End Function

    Function ObtieneTituloPestaña() As String Implements tsWPF.IApCabLin.ObtieneTituloPestaña
        Dim grp = CType(apCL.DataContext, gruposusuarios)
        ' On a new group Descripcion may still be Nothing.
        Return grp.Descripcion
    End Function

    Public Sub EstableceOrigenDatosAuxiliares() Implements tsWPF.IApCabLin.EstableceOrigenDatosAuxiliares

    End Sub


    Public Function ObtieneDataContext(ByVal ValorCampoIndice As Object) As Object Implements tsWPF.IApCabLin.ObtieneDataContext

        Dim gru As gruposusuarios

        ' A Nothing key value means a new group; any other value must convert to Integer.
        If ValorCampoIndice Is Nothing Then

            'alta
            gru = New gruposusuarios


        Else

            'Modificación, leemos el fichero.
            Dim idGrupo As Integer = CInt(ValorCampoIndice)
            ' First throws when no group has this idGrupo. It reads from bd, so ObtieneContexto
            ' must have run before this.
            gru = (From g In bd.gruposusuarios Where g.idGrupo = idGrupo).First

        End If

        'Es un control que tiene que ver con el Cabecero, y
        'hay que mover su enlace para que se actualice
        'con el origen de datos del cabecero.
        UsuariosGridControl.ItemsSource = gru.usuarios


        ' Menu groups come from the same context as the group, so the combo's items share that
        ' context.
        Dim lis = (From grp In bd.gruposmenus).ToList

        leGrupo.ItemsSource = lis

        'Devolvemos el elemento a establecer en el DataContext del cabecero.
        Return gru
    End Function


End Class
