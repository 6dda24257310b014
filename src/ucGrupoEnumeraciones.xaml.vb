' Edits one enumeration group together with its child enumeration rows, which are shown in
' gcEnumeraciones. ObtieneContexto creates bd from the first database of the connection, so it
' must run before ObtieneDataContext and ObtienePermisos. ObtieneDataContext returns a new group
' when no index is given and the stored group otherwise, and it binds that group's enumeraciones
' to the grid. Codes edited in the grid get the group code as a prefix, and the tab title comes
' from the group held in apCL.DataContext.
Imports tsWPF

Partial Public Class ucGrupoEnumeraciones
    Implements IApCabLin
    Private bd As bdMiroLia.miroliaEntities
#Region "Propiedades locales"
    Private WithEvents apCL As tsWPF.ApCabLin
#End Region

#Region "Metodos privados"
#End Region


#Region "Propiedades personalizadas de apLineas"

    Private Sub apCL_EstadoCambiado(EstadoAnterior As tsWPF.EstadosCablin, EstadoNuevo As tsWPF.EstadosCablin) Handles apCL.EstadoCambiado
        Select Case EstadoNuevo

        End Select
    End Sub

    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Grupo Enumeraciones"
        End Get
    End Property
    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idGrupoEnumeracion"
        End Get
    End Property
    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "gruposenumeraciones"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As tsWPF.ApCabLin) Implements IApCabLin.EstableceApCabLin
        apCL = ApCabLin
    End Sub

#End Region


    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As Data.Objects.ObjectContext Implements IApCabLin.ObtieneContexto
        bd = bdMiroLia.Utilidades.NuevaConexion(dcn.BasesDatos(0))

        Return bd
    End Function

    Private Sub tvEnumeraciones_CellValueChanged(sender As Object, e As DevExpress.Xpf.Grid.CellValueChangedEventArgs) Handles tvEnumeraciones.CellValueChanged
        ' Lowercasing the field name makes the column match regardless of the casing of its
        ' FieldName.
        Select Case e.Column.FieldName.ToLower
            Case "codigo"
                Dim ge As bdMiroLia.gruposenumeraciones = apCL.DataContext

                ' In VB a Nothing string compares equal to "", so nothing is prefixed while either
                ' code is blank. For group ZONA, typing N becomes ZONA.N and ZONA.N stays as it
                ' is. The check is case-sensitive, so zona.N becomes ZONA.zona.N.
                If CStr(e.Value) <> "" And ge.Grupo <> "" Then
                    If Not e.Value.ToString.StartsWith(ge.Grupo & ".") Then
                        Dim enu As bdMiroLia.enumeraciones = e.Row
                        enu.Codigo = ge.Grupo & "." & e.Value
                        Exit Sub
                    End If
                End If
        End Select
    End Sub

    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApCabLin.ObtienePermisos
        Return Comun.ObtienePermisos(bd, "AP.ENUMERACIONES", apCL.dsc.idUsuario)
    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim g As bdMiroLia.gruposenumeraciones = apCL.DataContext
        ' Reads apCL.DataContext, so this only works after the data context has been set.
        Return g.Grupo & " " & g.Descripcion
    End Function

    Public Sub EstableceOrigenDatosAuxiliares() Implements IApCabLin.EstableceOrigenDatosAuxiliares

    End Sub

    Public Function ObtieneDataContext(ValorCampoIndice As Object) As Object Implements IApCabLin.ObtieneDataContext

        Dim g As bdMiroLia.gruposenumeraciones
        If ValorCampoIndice Is Nothing Then
            g = New bdMiroLia.gruposenumeraciones
        Else
            ' CInt raises an error when the value can't be converted, and First raises one when no
            ' group has that id.
            Dim idGrupoEnumeracion As Integer = CInt(ValorCampoIndice)
            g = (From qg In bd.gruposenumeraciones
                Where qg.idGrupoEnumeracion = idGrupoEnumeracion
                Select qg).First
        End If
        gcEnumeraciones.ItemsSource = g.enumeraciones
        Return g
    End Function

End Class
