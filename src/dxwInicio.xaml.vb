Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Docking
Imports DevExpress.Xpf.Docking.Base
Imports DevExpress.Xpf.Editors
Imports DevExpress.Xpf.NavBar
Imports System.Globalization
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports bdMiroLia.Utilidades
Imports tsWPF.ApCabLin
Imports tsl5.Rutinas
Imports bdMiroLia

''' <summary>
''' A main window whose constructor repeats a login dialog until the credentials match a row in
''' usuarios, or exits the process if the user cancels. It then builds the navigation panel from the
''' menus table, filtered by the user's menu group and permissions. Each navigation item keeps its
''' menu Accion string in Tag, and AccionClick parses that string to find a type and a static method
''' by reflection and call it. The bd context opened at login serves every later menu query.
''' </summary>
Public Class dxwInicio
    Dim datconfcli As New tsl5.Datos.DatosConfiguracionCliente
    Dim datconexcli As tsl5.Datos.DatosConexionCliente
    Dim datsesioncli As tsl5.Datos.DatosSesionCliente
    ''' <summary>
    ''' Entity context opened during login on the first configured database; the navigation builders
    ''' query it, so they can only run after a successful login.
    ''' </summary>
    Dim bd As bdMiroLia.miroliaEntities

    Private Sub DXWindow1_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-ES")
            System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("es-ES")
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Adds one group per top-level menu of the session's menu group that is flagged for the panel
    ''' and for which the user has Consultar permission, in Orden order; every item is wired to
    ''' AccionClick.
    ''' </summary>
    Sub GeneraGruposNavegacion(NBC As NavBarControl, Evento As DevExpress.Xpf.Bars.ItemClickEventHandler)
        Dim lmenus = (From m In bd.menus
                 Where m.idGrupoMenu = dsc.idGrupoMenu And m.MostrarEnPanel = True
                 Order By m.Orden
                 Select m).ToList
        For Each m In lmenus
            If (ObtienePermisos(bd, m.idPermiso, dsc.idUsuario).Consultar) Then
                Dim ngr As New NavBarGroup
                ngr.Header = m.Texto.Replace("&", "")
                ' FindResource throws if EstiloGrupo is missing, and that exception sends the
                ' login back to the dialog through its Catch.
                ngr.Style = Me.FindResource("EstiloGrupo")
                GeneraElementosNavegacion(ngr, m, AddressOf Me.AccionClick)
                NBC.Groups.Add(ngr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills a group with the direct children of its menu row that are flagged for the panel, in
    ''' Orden order. A child without idPermiso is shown to everyone. Children with a blank Accion
    ''' are skipped, because the Tag string is all that AccionClick receives.
    ''' </summary>
    Sub GeneraElementosNavegacion(ByRef nbg As NavBarGroup, mi As menus, evento As EventHandler)
        Dim lmenus = (From m In bd.menus
                 Where (m.idMenuPadre = mi.idMenus) And m.MostrarEnPanel = True
                 Order By m.Orden
                 Select m).ToList
        For Each m As menus In lmenus
            If (m.idPermiso Is Nothing OrElse ObtienePermisos(bd, m.idPermiso, dsc.idUsuario).Consultar) Then
                If m.Accion.Trim <> "" Then
                    Dim nbi As New NavBarItem
                    nbi.Content = m.Texto.Replace("&", "")
                    nbi.Tag = m.Accion
                    AddHandler nbi.Click, evento
                    nbg.Items.Add(nbi)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads CLASE, ENS, SUB and PAR from the clicked item's Tag through Ttagi; with no CLASE the
    ''' click does nothing, and any exception is shown in a message box.
    ''' </summary>
    Sub AccionClick(sender As Object, e As EventArgs)
        Try
            Dim clase As String = Ttagi(sender.tag, "CLASE")
            If clase <> "" Then
                Dim ens As String = Ttagi(sender.tag, "ENS")
                Dim tipo As Type
                ' With ENS set, the file's bytes are loaded into a temporary AppDomain, the type
                ' is looked up case-insensitively without throwing, and the parameterless Shared
                ' SUB method runs; Finally unloads the domain even if the call fails, and PAR is
                ' not used.
                If ens <> "" Then
                    Dim dom = AppDomain.CreateDomain("prueba2")
                    tipo = dom.Load(IO.File.ReadAllBytes(ens)).GetType(clase, False, True)
                    Try
                        tipo.GetMethod(Ttagi(sender.tag, "SUB")).Invoke(Nothing, Nothing)
                    Finally
                        AppDomain.Unload(dom)
                        tipo = Nothing
                    End Try
                    Exit Sub
                Else
                    tipo = FindType(clase)
                End If
                Dim metodo = Ttagi(sender.tag, "SUB")
                Dim par As String = Ttagi(sender.tag, "PAR")
                ' A PAR that contains uccambiocontrasenna in any case skips reflection and opens
                ' the password-change control for the session user.
                If par.ToLower.Contains("uccambiocontrasenna") Then
                    AbrirUcCL(New ucCambioContrasenna, grupodoc, Nothing, dcfg, dcn, 0, dsc, "", dsc.idUsuario, True, Nothing)
                ElseIf par = "" Then
                    Dim ti = tipo.GetMethod(metodo)
                    ti.Invoke(Nothing, {Me, dcfg, dcn, dsc, sender.tag})
                Else
                    Dim ti = tipo.GetMethod(metodo)
                    ti.Invoke(Nothing, {par, Me, dcfg, dcn, dsc, sender.tag})
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        CargaConfiguracionAplicacion()
    End Sub

    Private Sub CargaConfiguracionAplicacion()
        Dim usuario As String
        Dim sha1Pwd As String
        Dim lusuarios As List(Of usuarios)
        Dim id As tsWPF.dxwIdentificacion = Nothing
Identificacion:
        Try

            id = New tsWPF.dxwIdentificacion
            id.ShowDialog()
            If Not id.Cancelar Then
                DXSplashScreen.Show(Of tsWPF.SplashScreenJalberen)()
                DXSplashScreen.SetState("Conectando a servidor ...")
                usuario = id.teUsuario.EditValue.ToString
                ' The stored value is SHA1 of a fixed prefix joined to the typed password, so the
                ' query compares hashes.
                sha1Pwd = tsl5.crypt.SHA1("GarsaNor." & id.pbeContrasenna.EditValue.ToString)
                dcn.BasesDatos.Add(ObtieneCBD)
                ' bd always connects to dcn.BasesDatos(0); on a retry this is still the entry
                ' added by the first attempt.
                bd = NuevaConexion(dcn.BasesDatos(0))
                ' The sha1Pwd <> "" test stops an empty hash from matching a row whose SHA1Passwd
                ' is empty.
                lusuarios = (From u In bd.usuarios Where u.Usuario = usuario And u.SHA1Passwd = sha1Pwd And sha1Pwd <> "" Select u).ToList
                If lusuarios.Count > 0 Then
                    Dim u1 As usuarios = lusuarios.First
                    ' Session data comes from the first matching user and is filled in before the
                    ' menus are generated, because the navigation queries read dsc.idGrupoMenu and
                    ' dsc.idUsuario.
                    dsc = New tsl5.Datos.DatosSesionCliente
                    dsc.idGruboBD = u1.idGrupobd
                    dsc.idGrupoMenu = u1.gruposusuarios.idGrupoMenu
                    dsc.idUsuario = u1.idUsuario
                    dsc.IdSesion = 0
                    Comun.dsc = dsc
                    If u1.idTema.HasValue Then
                        DevExpress.Xpf.Core.ThemeManager.ApplicationThemeName = u1.enumeraciones.ValorAlfabetico1
                    End If
                    GeneraGruposNavegacion(PanelNavegacion, Nothing)
                Else
                    Throw New Exception("Usuario o contraseña no válidos")
                End If
            Else
                Environment.Exit(0)
                GoTo Identificacion
            End If
        Catch ex As Exception
                ' Any failure, whether a wrong password or a database error, closes the splash and
                ' the dialog, shows the message and jumps back to Identificacion to show a fresh
                ' dialog.
                If DXSplashScreen.IsActive Then DXSplashScreen.Close()
                id.Close()
                DXMessageBox.Show(ex.Message, "Atención", MessageBoxButton.OK)
                GoTo Identificacion
        Finally
            If DXSplashScreen.IsActive Then DXSplashScreen.Close()
        End Try
    End Sub

    Private Sub DockLayoutManager1_DockItemClosed(sender As Object, e As DockItemClosedEventArgs) Handles DockLayoutManager1.DockItemClosed

    End Sub

    ''' <summary>
    ''' Ctrl+A enlarges and Ctrl+R shrinks the sender's scale by 0.05 per press, and a 1:1 transform
    ''' is created first if there is none; unlike the window handler, there is no bound.
    ''' </summary>
    Private Sub DockLayoutManager1_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        If (e.Key = [Key].A Or e.Key = [Key].R) And Keyboard.Modifiers = ModifierKeys.Control Then
            Dim st As ScaleTransform = TryCast(sender.LayoutTransform, ScaleTransform)
            If st Is Nothing Then
                st = New ScaleTransform(1, 1)
                sender.LayoutTransform = st
            End If
            If e.Key = [Key].A Then
                st.ScaleX += 0.05
                st.ScaleY += 0.05
            Else
                st.ScaleX -= 0.05
                st.ScaleY -= 0.05
            End If
            st.BeginAnimation(ScaleTransform.ScaleXProperty, Nothing)
            st.BeginAnimation(ScaleTransform.ScaleYProperty, Nothing)
        End If
    End Sub

    Private Sub gp_PreviewKeyDown(sender As Object, e As KeyEventArgs)

    End Sub


    ''' <summary>
    ''' Shift+Add/Subtract zooms the docking area in steps of 0.05 unless the focused element's tag
    ''' is webbrower. From 1.0, one Add gives 1.05; growth stops once ScaleX reaches about 2.5 and
    ''' shrinking stops at about 0.1.
    ''' </summary>
    Private Sub dxwInicio_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        If (e.Key = [Key].Subtract Or e.Key = [Key].Add) And Keyboard.Modifiers = ModifierKeys.Shift Then
            Dim elem As Object = FocusManager.GetFocusedElement(Me)
            If elem IsNot Nothing AndAlso elem.tag <> "webbrower" Then
                Dim st As ScaleTransform = TryCast(DockLayoutManager1.LayoutTransform, ScaleTransform)
                If st Is Nothing Then
                    st = New ScaleTransform(1, 1)
                    DockLayoutManager1.LayoutTransform = st
                End If
                If e.Key = [Key].Add Then
                    If st.ScaleX < 2.5 Then
                        st.ScaleX += 0.05
                        st.ScaleY += 0.05
                    End If
                Else
                    If st.ScaleX > 0.1 Then
                        st.ScaleX -= 0.05
                        st.ScaleY -= 0.05
                    End If
                End If
                ' Passing Nothing to BeginAnimation removes any running animation, so that
                ' animation cannot override the scale values just set.
                st.BeginAnimation(ScaleTransform.ScaleXProperty, Nothing)
                st.BeginAnimation(ScaleTransform.ScaleYProperty, Nothing)
                e.Handled = True
            End If
        End If

    End Sub

End Class
