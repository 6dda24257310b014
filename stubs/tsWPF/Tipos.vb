' Working replacement for the maker's tsWPF interfaces and small types (IApCabLin, IApLineas, Permisos, Accion, validation errors).

''' <summary>What an editor screen (header/detail) gives ApCabLin.</summary>
Public Interface IApCabLin
    ReadOnly Property Titulo As String
    ReadOnly Property CampoIndice As String
    ReadOnly Property NombreTablaBase As String
    Sub EstableceApCabLin(ApCabLin As ApCabLin)
    Function ObtieneContexto(dcn As DatosConexionCliente) As ObjectContext
    Function ObtienePermisos() As Permisos
    Function ObtieneTituloPestaña() As String
    Sub EstableceOrigenDatosAuxiliares()
    Function ObtieneDataContext(ValorCampoIndice As Object) As Object
End Interface

''' <summary>What a list screen gives ApLineas.</summary>
Public Interface IApLineas
    ReadOnly Property Titulo As String
    Sub EstableceDataContext(ByRef DataContext As Object)
    ReadOnly Property NombreTablaBase As String
    Sub Nuevo()
    Sub EstableceApLin(ApLin As ApLineas)
    Function ObtieneContexto(dcn As DatosConexionCliente) As ObjectContext
    Function ObtienePermisos() As Permisos
    Function ObtieneRejilla() As tsGridControl
    Function ObtieneCampoIndice() As String
End Interface

Public Class Permisos
    Public Property Consultar As Boolean
    Public Property Eliminar As Boolean
    Public Property Nuevos As Boolean
    Public Property Otros As Boolean
    Public Property Modificar As Boolean
    Public Property Impresion As Boolean
End Class

''' <summary>An entry of the action combo of a screen's bar.</summary>
Public Class Accion
    Public Property idAccion As Integer
    Public Property Descripcion As String
End Class

Public Enum EstadosCablin
    Alta
    Nuevo
    Editando
    Visualizar
End Enum

Public Class PropiedadesTS
    Public Property NombreCampo As String
End Class

Public Class ErrorValidacion
    Public Property Campo As String
    Public Property Control As Object
    Public Property Mensaje As String
    Public Property Valor As Object
    Public Property Tipo As DevExpress.XtraEditors.DXErrorProvider.ErrorType

    Public Sub New(campo As String, control As Object, mensaje As String, valor As Object, tipo As DevExpress.XtraEditors.DXErrorProvider.ErrorType)
        Me.Campo = campo
        Me.Control = control
        Me.Mensaje = mensaje
        Me.Valor = valor
        Me.Tipo = tipo
    End Sub
End Class

''' <summary>The standing validation errors of an editor, one per field; any of them stops a save.</summary>
Public Class ErroresValidacion
    Friend ReadOnly Errores As New Dictionary(Of String, ErrorValidacion)(StringComparer.OrdinalIgnoreCase)

    Public Sub AgregaError(ev As ErrorValidacion, e As ValidationEventArgs)
        Errores(If(ev.Campo, "")) = ev
        If e IsNot Nothing Then e.IsValid = False
    End Sub

    Public Sub EliminaError(campo As String)
        Errores.Remove(If(campo, ""))
    End Sub

    Friend Sub EliminaErroresDe(control As Object)
        For Each campo In Errores.Where(Function(x) x.Value.Control Is control).Select(Function(x) x.Key).ToList
            Errores.Remove(campo)
        Next
    End Sub
End Class

''' <summary>An image resource entry of the XAML, named by its ID.</summary>
Public Class foto32
    Public Property ID As String
End Class
