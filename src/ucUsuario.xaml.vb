Imports bdMiroLia
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Editors
Imports DevExpress.Xpf.Editors.Validation
Imports tsl5
Imports tsl5.Datos
Imports tsWPF

Public Class ucUsuario
    Implements IApCabLin


#Region "Propiedades Privadas"
    ''' <summary>
    ''' Set only by ObtieneContexto; ObtieneDataContext, EstableceOrigenDatosAuxiliares and
    ''' ObtienePermisos query through it, so it must be set first.
    ''' </summary>
    Dim bd As miroliaEntities
    ''' <summary>
    ''' Host assigned in EstableceApCabLin; WithEvents lets the AntesGuardar and ValidarControl
    ''' handlers receive its events.
    ''' </summary>
    Private WithEvents apCL As ApCabLin
#End Region

    ''' <summary>
    ''' Runs before saving: setting Cancelar stops the save, and errors go to the host's validation
    ''' list; only a confirmed password is hashed into the entity.
    ''' </summary>
    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef errores As System.Collections.Hashtable) Handles apCL.AntesGuardar
        Dim usuario As usuarios = CType(Me.apCL.DataContext, usuarios)
        ' TryCast yields Nothing for a non-string value, and VB treats Nothing = "" as True, so an
        ' empty and an absent password are handled the same.
        Dim contraseña As String = TryCast(Me.pbeContraseña.EditValue, String)

        ' A password is required only when creating (Alta); when editing, an empty password skips
        ' the block below and leaves the stored hash unchanged.
        If Me.apCL.Estado = EstadosCablin.Alta AndAlso contraseña = "" Then
            Dim err As New ErrorValidacion("contraseña", Me.pbeContraseña, "La contraseña es obligatoria", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
            Cancelar = True
            Me.apCL.ErroresValidacion.AgregaError(err, Nothing)
        End If

        ' Any non-empty password, in either state, must match its repetition before it replaces
        ' the hash.
        If contraseña <> "" Then

            Dim repeticion As String = TryCast(Me.pbeRepeticion.EditValue, String)
            ' An empty repetition is Nothing or "", which differs from a non-empty password, so it
            ' is reported as a mismatch.
            If contraseña <> repeticion Then
                Dim err As New ErrorValidacion("contraseña", Me.pbeContraseña, "La contraseña no coincide con la repeticion", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                Cancelar = True
                Me.apCL.ErroresValidacion.AgregaError(err, Nothing)
            Else
                Dim sha1passwd As String
                ' The fixed prefix is part of the hashed text, so any code that recomputes this
                ' hash must prepend the same prefix.
                sha1passwd = crypt.SHA1("GarsaNor." & contraseña)
                usuario.SHA1Passwd = sha1passwd
                ' Set to 1 whenever a new password is accepted, for new and edited users alike.
                usuario.idGrupobd = 1
            End If
        End If

    End Sub
    Private Sub apCL_ValidarControl(sender As Object, e As DevExpress.Xpf.Editors.ValidationEventArgs, ByRef ev As ErrorValidacion, ByRef ValorOriginalCambiado As Object) Handles apCL.ValidarControl
        Dim ts As PropiedadesTS = sender.parent.propiedadests
        If ts IsNot Nothing Then
            Dim usuario As usuarios = CType(Me.apCL.DataContext, usuarios)
            Dim campo As String = ts.NombreCampo.ToLower
        End If
    End Sub

    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Usuario"
        End Get

    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idUsuario"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "usuarios"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        Me.apCL = ApCabLin

    End Sub

    Public Function ObtieneContexto(dcn As DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApCabLin.ObtieneContexto
        bd = Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    ''' <summary>
    ''' Control-level check, only while the host has ValidarControles on; outside Alta it clears any
    ''' "contraseña" error, and because AntesGuardar uses the same key, this also clears errors
    ''' added there.
    ''' </summary>
    Private Sub pbeContraseña_Validate(sender As Object, e As DevExpress.Xpf.Editors.ValidationEventArgs) Handles pbeContraseña.Validate
        If apCL.ValidarControles Then
            Dim Realizar As Boolean = apCL.Estado = EstadosCablin.Alta
            If Realizar Then
                Dim contraseña As String = TryCast(e.Value, String)
                If contraseña = "" Then
                    Dim err As New ErrorValidacion("contraseña", Me.pbeContraseña, "La contraseña es obligatoria", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                    Me.apCL.ErroresValidacion.AgregaError(err, e)
                    e.IsValid = False
                Else
                    Me.apCL.ErroresValidacion.EliminaError("contraseña")
                End If
            Else
                Me.apCL.ErroresValidacion.EliminaError("contraseña")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only checks that the repetition is present when creating; whether it matches the password is
    ''' checked only in AntesGuardar.
    ''' </summary>
    Private Sub pbeRepeticion_Validate(sender As Object, e As DevExpress.Xpf.Editors.ValidationEventArgs) Handles pbeRepeticion.Validate
        If apCL.ValidarControles Then
            Dim Realizar As Boolean = apCL.Estado = EstadosCablin.Alta
            If Realizar Then
                Dim repeticion As String = TryCast(e.Value, String)
                If repeticion = "" Then
                    Dim err As New ErrorValidacion("repeticion", Me.pbeRepeticion, "La repetición es obligatoria", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                    Me.apCL.ErroresValidacion.AgregaError(err, e)
                    e.IsValid = False
                Else
                    Me.apCL.ErroresValidacion.EliminaError("repeticion")
                End If
            Else
                Me.apCL.ErroresValidacion.EliminaError("repeticion")
            End If
        End If
    End Sub
    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApCabLin.ObtienePermisos
        Return Comun.ObtienePermisos(bd, "AP.PERMISOS", Me.apCL.dsc.idUsuario)
    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        ' Requires the DataContext to be a usuarios; the tab shows its Nombre.
        Dim usuario As usuarios = CType(Me.apCL.DataContext, usuarios)
        Return usuario.Nombre
    End Function

    Public Sub EstableceOrigenDatosAuxiliares() Implements IApCabLin.EstableceOrigenDatosAuxiliares
        ' The group lookup lists every gruposusuarios row; the theme combo lists only
        ' enumeraciones whose group is "TEMAS".
        Me.leGrupo.ItemsSource = (From g In bd.gruposusuarios Select g).ToList
        Me.cbTema.ItemsSource = (From en In bd.enumeraciones Where en.gruposenumeraciones.Grupo = "TEMAS").ToList
    End Sub

    Public Function ObtieneDataContext(ValorCampoIndice As Object) As Object Implements IApCabLin.ObtieneDataContext
        Dim usuario As usuarios
        ' Nothing means a new, unsaved usuarios; any other value is cast to Integer, and First
        ' throws if no user has that id.
        If ValorCampoIndice Is Nothing Then
            usuario = New usuarios
        Else
            Dim idUsuario As Integer = CType(ValorCampoIndice, Integer)
            usuario = (From p In bd.usuarios Where p.idUsuario = idUsuario).First
        End If
        Return usuario
    End Function
End Class
