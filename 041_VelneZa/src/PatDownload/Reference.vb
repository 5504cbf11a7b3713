' Defines the client side of a WCF service. PatentDownloadClient forwards each of its four calls
' unchanged to the channel that ClientBase builds, either from the configuration file or from a
' binding and address the caller supplies. Two data contracts carry the GetBookMarkInfo reply:
' BookMarkInfoResult wraps a single BookMarkInfo of seven integers. Both classes follow one
' pattern. Each property setter stores a value only when it differs and then raises
' PropertyChanged, and any unrecognised wire members are kept in ExtensionData so they survive a
' round trip.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel


Namespace PatDownload
    
    ''' <summary>
    ''' The Name and Namespace here must match the service's contract, because
    ''' DataContractSerializer matches incoming elements by both. A mismatch leaves BookMarkInfo as
    ''' Nothing instead of raising an error.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute(Name:="BookMarkInfoResult", [Namespace]:="http://schemas.datacontract.org/2004/07/PatentDownloadClient"), _
     System.SerializableAttribute()> _
    Public Class BookMarkInfoResult
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Marked NonSerialized, so binary serialization of a [Serializable] instance drops the
        ''' extension data. Only DataContractSerializer keeps it, through IExtensibleDataObject.
        ''' </summary>
        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets binary deserialization accept a stream without this field, leaving it
        ''' Nothing instead of failing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private BookMarkInfoField As VelneZa.PatDownload.BookMarkInfo
        
        ''' <summary>
        ''' DataContractSerializer fills this on read with elements it did not recognise and writes
        ''' them back on send. Browsable(false) only hides it from property grids.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' If the reply has no BookMarkInfo element, this stays Nothing, so callers must check
        ''' before reading counts.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property BookMarkInfo() As VelneZa.PatDownload.BookMarkInfo
            Get
                Return Me.BookMarkInfoField
            End Get
            Set
                ' This compares references, not contents. Assigning the same instance, or Nothing
                ' over Nothing, raises no event. A different instance with identical values still
                ' raises PropertyChanged.
                If (Object.ReferenceEquals(Me.BookMarkInfoField, value) <> true) Then
                    Me.BookMarkInfoField = value
                    Me.RaisePropertyChanged("BookMarkInfo")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Bindings subscribe here. The event fires only from setters, never during
        ''' deserialization, because the serializer writes the backing fields directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' When there are no subscribers, RaiseEvent does nothing, so no null check is needed. The
        ''' name passed must equal the property name exactly, or bound views will not refresh.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Seven Integer members that all default to 0. A value of 0 after a call cannot be told apart
    ''' from a member the service never sent.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute(Name:="BookMarkInfo", [Namespace]:="http://schemas.datacontract.org/2004/07/PatentDownloadClient"), _
     System.SerializableAttribute()> _
    Public Class BookMarkInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Like every backing field in this class, it is optional for binary deserialization and
        ''' starts at 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private OutCountField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private OutReportField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private OutBibField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private OutAbstField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private OutClaimsField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private OutDescField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private OutFigureField As Integer
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Integer.Equals compares by value. If OutCount is already 5, setting 5 raises nothing,
        ''' while setting 6 stores it and raises "OutCount" once. The other six properties follow
        ''' the same rule under their own names.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property OutCount() As Integer
            Get
                Return Me.OutCountField
            End Get
            Set
                If (Me.OutCountField.Equals(value) <> true) Then
                    Me.OutCountField = value
                    Me.RaisePropertyChanged("OutCount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property OutReport() As Integer
            Get
                Return Me.OutReportField
            End Get
            Set
                If (Me.OutReportField.Equals(value) <> true) Then
                    Me.OutReportField = value
                    Me.RaisePropertyChanged("OutReport")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property OutBib() As Integer
            Get
                Return Me.OutBibField
            End Get
            Set
                If (Me.OutBibField.Equals(value) <> true) Then
                    Me.OutBibField = value
                    Me.RaisePropertyChanged("OutBib")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property OutAbst() As Integer
            Get
                Return Me.OutAbstField
            End Get
            Set
                If (Me.OutAbstField.Equals(value) <> true) Then
                    Me.OutAbstField = value
                    Me.RaisePropertyChanged("OutAbst")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property OutClaims() As Integer
            Get
                Return Me.OutClaimsField
            End Get
            Set
                If (Me.OutClaimsField.Equals(value) <> true) Then
                    Me.OutClaimsField = value
                    Me.RaisePropertyChanged("OutClaims")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property OutDesc() As Integer
            Get
                Return Me.OutDescField
            End Get
            Set
                If (Me.OutDescField.Equals(value) <> true) Then
                    Me.OutDescField = value
                    Me.RaisePropertyChanged("OutDesc")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property OutFigure() As Integer
            Get
                Return Me.OutFigureField
            End Get
            Set
                If (Me.OutFigureField.Equals(value) <> true) Then
                    Me.OutFigureField = value
                    Me.RaisePropertyChanged("OutFigure")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Each instance owns one channel. If a call fails at the communication level, the channel
    ''' becomes Faulted and later calls on this instance fail as well, so a new client must be
    ''' created. Callers should Close or Abort it when done.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class PatentDownloadClient
        Inherits System.ServiceModel.ClientBase(Of IPatentDownload)
        Implements IPatentDownload
        
        ''' <summary>
        ''' Uses the single endpoint configured for the IPatentDownload contract in the application
        ''' configuration file. Construction fails if no matching endpoint, or more than one, is
        ''' present.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects the configured endpoint whose name matches endpointConfigurationName.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes binding and behaviours from the named configuration entry but replaces its address
        ''' with remoteAddress, parsed as a URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration file at all. Binding and address are given directly, so settings
        ''' must match the service's binding.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' The first use of Channel opens the proxy. The docId array is serialized as one request,
        ''' and service faults come back as exceptions rather than as a result value.
        ''' </summary>
        Public Function GetFirstPages(ByVal docId() As Integer) As VelneZa.PatDownload.FirstPageQueryResult Implements VelneZa.PatDownload.IPatentDownload.GetFirstPages
            Return MyBase.Channel.GetFirstPages(docId)
        End Function
        
        ''' <summary>
        ''' Sends a single id and blocks until the service replies or the binding's timeout expires.
        ''' </summary>
        Public Function GetAllPages(ByVal docId As Integer) As VelneZa.PatDownload.AllPageQueryResult Implements VelneZa.PatDownload.IPatentDownload.GetAllPages
            Return MyBase.Channel.GetAllPages(docId)
        End Function
        
        ''' <summary>
        ''' Same synchronous forwarding as GetAllPages, returning the service's figure result for
        ''' one id.
        ''' </summary>
        Public Function GetFigures(ByVal docId As Integer) As VelneZa.PatDownload.AllFiguresQueryResult Implements VelneZa.PatDownload.IPatentDownload.GetFigures
            Return MyBase.Channel.GetFigures(docId)
        End Function
        
        ''' <summary>
        ''' All three parameters are Strings and are passed positionally, so swapping arguments at a
        ''' call site compiles but sends a different request.
        ''' </summary>
        Public Function GetBookMarkInfo(ByVal cc As String, ByVal docNo As String, ByVal kd As String) As VelneZa.PatDownload.BookMarkInfoResult Implements VelneZa.PatDownload.IPatentDownload.GetBookMarkInfo
            Return MyBase.Channel.GetBookMarkInfo(cc, docNo, kd)
        End Function
    End Class
    
End Namespace
