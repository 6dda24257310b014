Imports System.Data.Objects
Imports tsWPF
Imports System.Data.Objects.DataClasses
Imports bdMiroLia
Imports tsl5.Datos
Imports System.Data.Objects.SqlClient
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.Editors
Imports tsl5.crypt
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.LayoutControl


Class ucCambioContrasenna
    Implements IApCabLin

#Region "ApCabLin"
    ''' <summary>
    ''' Host set by EstableceApCabLin; its DataContext is the usuarios record returned by
    ''' ObtieneDataContext, and every handler below reads that record through it.
    ''' </summary>
    Dim WithEvents apCL As ApCabLin

    ''' <summary>
    ''' Runs before saving. The three password boxes are checked only as a group: when all are empty
    ''' (a null EditValue compares equal to "" in Visual Basic), nothing is validated and the stored
    ''' hash is left unchanged. When any of them is filled, each failed check sets Cancelar and adds
    ''' a critical error, so one save attempt can report several errors at once.
    ''' </summary>
    Private Sub apCL_AntesGuardar(ByVal sender As Object, ByVal e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef errores As Hashtable) Handles apCL.AntesGuardar
        Dim u As usuarios = DirectCast(apCL.DataContext, usuarios)
        Dim viejaContraseña = TryCast(pbeContraseñaActual.EditValue, String)
        Dim nuevaContraseña = TryCast(pbeContraseña.EditValue, String)
        Dim repeticionContraseña = TryCast(pbeRepeticion.EditValue, String)
        If nuevaContraseña <> "" Or viejaContraseña <> "" Or repeticionContraseña <> "" Then
            ' The stored hash is built from the fixed prefix followed by the password, so the
            ' typed current password is hashed the same way before comparing; if it differs, the
            ' save is cancelled.
            If SHA1("GarsaNor." & viejaContraseña) <> u.SHA1Passwd Then
                Dim ev = New ErrorValidacion("almacenar-contraseña", pbeContraseñaActual, "La contraseña actual no es correcta", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                Cancelar = True
                apCL.ErroresValidacion.AgregaError(ev, Nothing)
            End If
            ' Example: current password typed but the new one left blank skips to the
            ' "obligatoria" error below; new "abc" with repetition "abd" gives the mismatch error
            ' instead.
            If nuevaContraseña <> "" Then
                If nuevaContraseña <> repeticionContraseña Then
                    Dim ev = New ErrorValidacion("almacenar-contraseñanueva", pbeContraseña, "La contraseña nueva no coincide con la repeticion", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                    Cancelar = True
                    apCL.ErroresValidacion.AgregaError(ev, Nothing)

                Else
                    ' With matching new values, for example "abc" and "abc", the hash of the
                    ' prefix plus "abc" replaces SHA1Passwd. If the current-password check above
                    ' already failed, Cancelar stays True, so these changes are made on the entity
                    ' but the save does not go ahead.
                    Dim nuevaClaveSHA = SHA1("GarsaNor." & nuevaContraseña)
                    u.SHA1Passwd = nuevaClaveSHA
                    u.idGrupobd = 1
                End If

            Else

                Dim ev = New ErrorValidacion("almacenar-contraseñanueva", pbeContraseña, "La contraseña nueva es obligatoria", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                Cancelar = True
                apCL.ErroresValidacion.AgregaError(ev, Nothing)
            End If

        End If

    End Sub

    ''' <summary>
    ''' After saving, if the user has a theme selected, its name from the linked enumeraciones row
    ''' is applied to the whole application at once.
    ''' </summary>
    Private Sub apCL_DespuesGuardar(ByVal sender As Object, ByVal e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByVal Cancelar As Boolean) Handles apCL.DespuesGuardar
        Dim u As usuarios = DirectCast(apCL.DataContext, usuarios)
        If u.idTema IsNot Nothing Then
            ThemeManager.ApplicationThemeName = u.enumeraciones.ValorAlfabetico1
        End If

    End Sub

    Private Sub apCL_ValidarControl(ByVal sender As Object, ByVal e As DevExpress.Xpf.Editors.ValidationEventArgs, ByRef ev As tsWPF.ErrorValidacion, ByRef ValorOriginalCambiado As Object) Handles apCL.ValidarControl
        Dim pts As PropiedadesTS = sender.parent.propiedadests
        If pts IsNot Nothing Then
            Dim u As usuarios = DirectCast(apCL.DataContext, usuarios)
            Dim noCampo As String = pts.NombreCampo.ToLower
            Select Case noCampo
                

            End Select


        End If

    End Sub

    Public ReadOnly Property Titulo As String Implements tsWPF.IApCabLin.Titulo
        Get
            Return "Usuario"
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements tsWPF.IApCabLin.CampoIndice
        Get
            Return "idUsuario"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements tsWPF.IApCabLin.NombreTablaBase
        Get
            Return "usuarios"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As tsWPF.ApCabLin) Implements tsWPF.IApCabLin.EstableceApCabLin
        apCL = ApCabLin
    End Sub

#End Region

    Dim bd As miroliaEntities
    Public Function ObtieneContexto(ByVal dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements tsWPF.IApCabLin.ObtieneContexto
        bd = Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    ''' <summary>
    ''' Validates only while the host has validation switched on. An empty password is flagged only
    ''' for a new record that already has a Nombre; in any non-new state, a leftover "contraseña"
    ''' error is removed. The key passed to AgregaError and EliminaError must match.
    ''' </summary>
    Private Sub pbeContraseña_Validate(sender As Object, e As ValidationEventArgs) Handles pbeContraseña.Validate
        If apCL.ValidarControles Then
            If apCL.Estado = EstadosCablin.Nuevo Then
                Dim u As usuarios = DirectCast(apCL.DataContext, usuarios)
                If u.Nombre IsNot Nothing Then
                    Dim viejaContraseña = TryCast(e.Value, String)
                    If viejaContraseña = "" Then
                        Dim ev = New ErrorValidacion("contraseña", pbeContraseña, "La contraseña es obligatoria", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                        apCL.ErroresValidacion.AgregaError(ev, e)
                        e.IsValid = False
                    Else
                        apCL.ErroresValidacion.EliminaError("contraseña")
                    End If
                End If
            Else

                apCL.ErroresValidacion.EliminaError("contraseña")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same empty-value rule to the repetition box, using its own "repeticion" error
    ''' key, so the two errors are added and removed independently.
    ''' </summary>
    Private Sub pbeRepeticion_Validate(sender As Object, e As ValidationEventArgs) Handles pbeRepeticion.Validate
        If apCL.ValidarControles Then
            If apCL.Estado = EstadosCablin.Nuevo Then
                Dim u As usuarios = DirectCast(apCL.DataContext, usuarios)
                If u.Nombre IsNot Nothing Then
                    Dim repeticion = TryCast(e.Value, String)
                    If repeticion = "" Then
                        Dim ev = New ErrorValidacion("repeticion", pbeRepeticion, "La repetición es obligatoria", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                        apCL.ErroresValidacion.AgregaError(ev, e)
                        e.IsValid = False
                    Else
                        apCL.ErroresValidacion.EliminaError("repeticion")
                    End If
                Else
                    apCL.ErroresValidacion.EliminaError("repeticion")
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' The screen grants only Consultar and Modificar: a user can view and edit this one record but
    ''' cannot create, delete, print or run other actions.
    ''' </summary>
    Public Function ObtienePermisos() As tsWPF.Permisos Implements tsWPF.IApCabLin.ObtienePermisos
        Dim p As New tsWPF.Permisos
        p.Consultar = True
        p.Nuevos = False
        p.Eliminar = False
        p.Impresion = False
        p.Modificar = True
        p.Otros = False
        Return p
    End Function

    ''' <summary>
    ''' The tab is titled with the user's Nombre taken from the loaded record.
    ''' </summary>
    Public Function ObtieneTituloPestaña() As String Implements tsWPF.IApCabLin.ObtieneTituloPestaña
        Dim u As usuarios = DirectCast(apCL.DataContext, usuarios)
        Return u.Nombre
    End Function

    ''' <summary>
    ''' The theme combo lists only enumeraciones whose group is "TEMAS", the same rows whose
    ''' ValorAlfabetico1 becomes the application theme after saving.
    ''' </summary>
    Public Sub EstableceOrigenDatosAuxiliares() Implements tsWPF.IApCabLin.EstableceOrigenDatosAuxiliares
        cbTema.ItemsSource = (From en In bd.enumeraciones
                            Where en.gruposenumeraciones.Grupo = "TEMAS").ToList
    End Sub

    ''' <summary>
    ''' The key passed in is not used for the query: the record loaded is always that of the
    ''' logged-in user, Comun.dsc.idUsuario. First throws an exception if no usuarios row has that
    ''' id.
    ''' </summary>
    Public Function ObtieneDataContext(ValorCampoIndice As Object) As Object Implements tsWPF.IApCabLin.ObtieneDataContext
        Dim idUsuario As Integer = Comun.dsc.idUsuario
        Dim r As usuarios = (From p In bd.usuarios
                           Select p
                           Where p.idUsuario = idUsuario).First
        ValorCampoIndice = idUsuario
        Return r
    End Function
End Class
