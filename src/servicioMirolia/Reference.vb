Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Threading.Tasks


Namespace servicioMirolia
    
    ''' <summary>
    ''' Name and Namespace must match the service's contract, or the fields will not bind when a
    ''' response is read. This class carries GeneratedCode, so hand edits are lost when the service
    ''' reference is refreshed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="EstadoCapitulo", [Namespace]:="http://schemas.datacontract.org/2004/07/WcfMiroLia"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class EstadoCapitulo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' ExtensionData keeps members the service sends that this class does not declare, so they
        ''' survive a round trip. It is excluded from binary serialization under Serializable.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets binary deserialization succeed when this field is absent from the
        ''' stream.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstadoMP3Field As String
        
        ''' <summary>
        ''' Like EstadoMP3Field, this can be missing from a binary stream. If a response omits the
        ''' member, it stays Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstadoOGGField As String
        
        ''' <summary>
        ''' Stays 0 when the response omits it.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idCapituloField As Integer
        
        ''' <summary>
        ''' Hidden from property grids and designers. The data contract serializer still fills it on
        ''' read and writes it back on send, through IExtensibleDataObject.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                ' Unlike the data members, setting this raises no PropertyChanged, so bound views
                ' are not told about it.
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No Name is given, so the wire element is the property name itself, and renaming the
        ''' property breaks binding. With no Order set, members are written in ordinal name order:
        ''' EstadoMP3, EstadoOGG, then idCapitulo, because uppercase letters sort before lowercase.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EstadoMP3() As String
            Get
                ' Returns the stored reference as it is. A member the response lacked reads as
                ' Nothing.
                Return Me.EstadoMP3Field
            End Get
            Set
                ' For strings this compares references, not text. Assigning an equal string that
                ' is a different instance still raises PropertyChanged.
                If (Object.ReferenceEquals(Me.EstadoMP3Field, value) <> true) Then
                    ' The field is updated before the event is raised, so any handler that reads
                    ' EstadoMP3 sees the new value.
                    Me.EstadoMP3Field = value
                    ' The name passed must match the property name exactly, or bindings listening
                    ' for "EstadoMP3" will not refresh.
                    Me.RaisePropertyChanged("EstadoMP3")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EstadoOGG() As String
            Get
                Return Me.EstadoOGGField
            End Get
            Set
                ' Nothing to Nothing raises no event, but Nothing to an empty string does, because
                ' they are different references.
                If (Object.ReferenceEquals(Me.EstadoOGGField, value) <> true) Then
                    ' Assigned before raising, as in EstadoMP3, so handlers observe the new text.
                    Me.EstadoOGGField = value
                    Me.RaisePropertyChanged("EstadoOGG")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' A plain Integer, so the value 0 cannot be told apart from an omitted member.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property idCapitulo() As Integer
            Get
                Return Me.idCapituloField
            End Get
            Set
                ' Compares by value, so assigning the same number raises no event.
                If (Me.idCapituloField.Equals(value) <> true) Then
                    ' Example: the value is 5 and 7 is assigned. The field becomes 7 first, then
                    ' PropertyChanged fires. Assigning 7 again fires nothing.
                    Me.idCapituloField = value
                    Me.RaisePropertyChanged("idCapitulo")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The event is raised from each data member setter when its value changes. The
        ''' deserializer writes the backing fields directly, so reading a response raises nothing.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so subclasses can raise the event for their own members. The name is passed
        ''' through unchecked, so a misspelled name silently fails to refresh bindings.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' With no subscribers, RaiseEvent does nothing. Handlers run synchronously on the
            ' thread that called the setter, with this instance as sender.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' ConfigurationName is the contract name that endpoint entries in the application
    ''' configuration must use.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="servicioMirolia.IServiciosMiroLia")>  _
    Public Interface IServiciosMiroLia
        
        ''' <summary>
        ''' IsOneWay is not set, so even this Sub is request-reply. The caller blocks until the
        ''' reply arrives, and service faults come back as exceptions.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiciosMiroLia/GeneraDirectorio", ReplyAction:="http://tempuri.org/IServiciosMiroLia/GeneraDirectorioResponse")>  _
        Sub GeneraDirectorio(ByVal Directorio As String)
        
        ''' <summary>
        ''' Shares its Action with the synchronous operation, so both versions call the same single
        ''' operation on the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiciosMiroLia/GeneraDirectorio", ReplyAction:="http://tempuri.org/IServiciosMiroLia/GeneraDirectorioResponse")>  _
        Function GeneraDirectorioAsync(ByVal Directorio As String) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' The order of the two strings matters. The first is the existing directory and the second
        ''' is the new one, so swapping them would still send a valid message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiciosMiroLia/ActualizaDirectorio", ReplyAction:="http://tempuri.org/IServiciosMiroLia/ActualizaDirectorioResponse")>  _
        Sub ActualizaDirectorio(ByVal DirectorioAnterior As String, ByVal DirectorioNuevo As String)
        
        ''' <summary>
        ''' Same Action pair as ActualizaDirectorio, so the service sees no difference between the
        ''' synchronous and Task-based calls.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiciosMiroLia/ActualizaDirectorio", ReplyAction:="http://tempuri.org/IServiciosMiroLia/ActualizaDirectorioResponse")>  _
        Function ActualizaDirectorioAsync(ByVal DirectorioAnterior As String, ByVal DirectorioNuevo As String) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' Returns a single EstadoCapitulo. Its idCapitulo is 0 if the service left that member
        ''' out.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiciosMiroLia/ObtieneEstadoCapitulo", ReplyAction:="http://tempuri.org/IServiciosMiroLia/ObtieneEstadoCapituloResponse")>  _
        Function ObtieneEstadoCapitulo(ByVal Capitulo As Integer) As EstadoCapitulo
        
        ''' <summary>
        ''' The Task completes with the deserialized EstadoCapitulo, or faults with the same
        ''' exception the synchronous call would throw.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiciosMiroLia/ObtieneEstadoCapitulo", ReplyAction:="http://tempuri.org/IServiciosMiroLia/ObtieneEstadoCapituloResponse")>  _
        Function ObtieneEstadoCapituloAsync(ByVal Capitulo As Integer) As System.Threading.Tasks.Task(Of EstadoCapitulo)
        
        ''' <summary>
        ''' idObraVersion is nullable here but a plain Integer in ActualizaObraVersion.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiciosMiroLia/ObtieneEstadoCapitulos", ReplyAction:="http://tempuri.org/IServiciosMiroLia/ObtieneEstadoCapitulosResponse")>  _
        Function ObtieneEstadoCapitulos(ByVal idObraVersion As System.Nullable(Of Integer)) As EstadoCapitulo()
        
        ''' <summary>
        ''' Also nullable, so passing Nothing sends an empty value rather than 0.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiciosMiroLia/ObtieneEstadoCapitulos", ReplyAction:="http://tempuri.org/IServiciosMiroLia/ObtieneEstadoCapitulosResponse")>  _
        Function ObtieneEstadoCapitulosAsync(ByVal idObraVersion As System.Nullable(Of Integer)) As System.Threading.Tasks.Task(Of EstadoCapitulo())
        
        ''' <summary>
        ''' Takes a non-nullable Integer, so unlike ObtieneEstadoCapitulos a caller cannot send
        ''' Nothing. It returns the same array type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiciosMiroLia/ActualizaObraVersion", ReplyAction:="http://tempuri.org/IServiciosMiroLia/ActualizaObraVersionResponse")>  _
        Function ActualizaObraVersion(ByVal idObraVersion As Integer) As EstadoCapitulo()
        
        ''' <summary>
        ''' Same Action as ActualizaObraVersion, so both map to one service operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiciosMiroLia/ActualizaObraVersion", ReplyAction:="http://tempuri.org/IServiciosMiroLia/ActualizaObraVersionResponse")>  _
        Function ActualizaObraVersionAsync(ByVal idObraVersion As Integer) As System.Threading.Tasks.Task(Of EstadoCapitulo())
    End Interface
    
    ''' <summary>
    ''' Implements each contract member by forwarding it unchanged to the channel that ClientBase
    ''' creates. It adds no caching, retries or checks of its own. It owns a communication object
    ''' that should be closed, or aborted after a fault, when the caller is done.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ServiciosMiroLiaClient
        Inherits System.ServiceModel.ClientBase(Of GestionMirolia.servicioMirolia.IServiciosMiroLia)
        Implements GestionMirolia.servicioMirolia.IServiciosMiroLia
        
        ''' <summary>
        ''' Takes its binding and address from the application configuration, looked up through the
        ''' contract's ConfigurationName.
        ''' </summary>
        Public Sub New()
            ' If the configuration holds more than one endpoint for this contract, ClientBase
            ' cannot choose one and construction fails. Use a named constructor then.
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            ' Selects the endpoint whose name attribute equals endpointConfigurationName, which
            ' helps when several endpoints share the contract.
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' Keeps the binding from the named endpoint but sends to remoteAddress instead of the
            ' configured address.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Same as the string overload, but an EndpointAddress object can also carry identity
            ' and headers.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Uses the given binding and address without reading the configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Nothing is read from configuration here, so binding settings such as timeouts and
            ' message size limits must be set on this binding object.
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Sub GeneraDirectorio(ByVal Directorio As String) Implements GestionMirolia.servicioMirolia.IServiciosMiroLia.GeneraDirectorio
            ' Every call goes through the ClientBase channel. Once that channel has faulted, this
            ' client cannot be reused and a new one must be created.
            MyBase.Channel.GeneraDirectorio(Directorio)
        End Sub
        
        Public Function GeneraDirectorioAsync(ByVal Directorio As String) As System.Threading.Tasks.Task Implements GestionMirolia.servicioMirolia.IServiciosMiroLia.GeneraDirectorioAsync
            ' Returns without waiting for the reply, and uses the same channel as the synchronous
            ' call.
            Return MyBase.Channel.GeneraDirectorioAsync(Directorio)
        End Function
        
        Public Sub ActualizaDirectorio(ByVal DirectorioAnterior As String, ByVal DirectorioNuevo As String) Implements GestionMirolia.servicioMirolia.IServiciosMiroLia.ActualizaDirectorio
            ' Arguments are forwarded in the order received: previous directory first, new one
            ' second.
            MyBase.Channel.ActualizaDirectorio(DirectorioAnterior, DirectorioNuevo)
        End Sub
        
        Public Function ActualizaDirectorioAsync(ByVal DirectorioAnterior As String, ByVal DirectorioNuevo As String) As System.Threading.Tasks.Task Implements GestionMirolia.servicioMirolia.IServiciosMiroLia.ActualizaDirectorioAsync
            ' The returned Task carries no result and only signals completion or failure.
            Return MyBase.Channel.ActualizaDirectorioAsync(DirectorioAnterior, DirectorioNuevo)
        End Function
        
        Public Function ObtieneEstadoCapitulo(ByVal Capitulo As Integer) As GestionMirolia.servicioMirolia.EstadoCapitulo Implements GestionMirolia.servicioMirolia.IServiciosMiroLia.ObtieneEstadoCapitulo
            ' The EstadoCapitulo returned is a freshly deserialized object, separate from any
            ' earlier result.
            Return MyBase.Channel.ObtieneEstadoCapitulo(Capitulo)
        End Function
        
        Public Function ObtieneEstadoCapituloAsync(ByVal Capitulo As Integer) As System.Threading.Tasks.Task(Of GestionMirolia.servicioMirolia.EstadoCapitulo) Implements GestionMirolia.servicioMirolia.IServiciosMiroLia.ObtieneEstadoCapituloAsync
            ' Awaiting this yields the same object the synchronous overload would return.
            Return MyBase.Channel.ObtieneEstadoCapituloAsync(Capitulo)
        End Function
        
        Public Function ObtieneEstadoCapitulos(ByVal idObraVersion As System.Nullable(Of Integer)) As GestionMirolia.servicioMirolia.EstadoCapitulo() Implements GestionMirolia.servicioMirolia.IServiciosMiroLia.ObtieneEstadoCapitulos
            ' A Nothing idObraVersion is passed through unchanged to the service.
            Return MyBase.Channel.ObtieneEstadoCapitulos(idObraVersion)
        End Function
        
        Public Function ObtieneEstadoCapitulosAsync(ByVal idObraVersion As System.Nullable(Of Integer)) As System.Threading.Tasks.Task(Of GestionMirolia.servicioMirolia.EstadoCapitulo()) Implements GestionMirolia.servicioMirolia.IServiciosMiroLia.ObtieneEstadoCapitulosAsync
            ' Same nullable pass-through as ObtieneEstadoCapitulos, without blocking the caller.
            Return MyBase.Channel.ObtieneEstadoCapitulosAsync(idObraVersion)
        End Function
        
        Public Function ActualizaObraVersion(ByVal idObraVersion As Integer) As GestionMirolia.servicioMirolia.EstadoCapitulo() Implements GestionMirolia.servicioMirolia.IServiciosMiroLia.ActualizaObraVersion
            ' Returns whatever array the service sends for this version, without filtering or
            ' copying here.
            Return MyBase.Channel.ActualizaObraVersion(idObraVersion)
        End Function
        
        Public Function ActualizaObraVersionAsync(ByVal idObraVersion As Integer) As System.Threading.Tasks.Task(Of GestionMirolia.servicioMirolia.EstadoCapitulo()) Implements GestionMirolia.servicioMirolia.IServiciosMiroLia.ActualizaObraVersionAsync
            ' Awaiting this gives the same array as ActualizaObraVersion, on the same channel.
            Return MyBase.Channel.ActualizaObraVersionAsync(idObraVersion)
        End Function
    End Class
End Namespace
