' Data contracts for a web service that returns patent page images. Three result types each wrap
' an array of ImagePage, and an ImagePage carries a document id, a page number and the raw image
' bytes. Each contract name and namespace must match the service's contract, or the serializer
' will not map incoming elements to these classes. Every setter raises PropertyChanged only when
' the value really changes, and ExtensionData keeps elements the client does not know so they
' survive a round trip.
Namespace PatDownload
''' <summary>
''' Result that holds the pages of a first-page query in the Pages array.
''' </summary>
<System.Runtime.Serialization.DataContractAttribute(Name:="FirstPageQueryResult", [Namespace]:="http://schemas.datacontract.org/2004/07/PatentDownloadClient"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
Public Class FirstPageQueryResult
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' Excluded from [Serializable] formatter serialization. The data contract serializer fills it
    ''' through IExtensibleDataObject instead.
    ''' </summary>
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' OptionalField lets formatter deserialization succeed when a stream has no value for this
    ''' field, leaving the array Nothing.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PagesField() As ImagePage
    
    ''' <summary>
    ''' Hidden from property grids. It holds members received from the service that have no matching
    ''' property here, so that they are sent back unchanged.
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
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Pages() As ImagePage()
        Get
            Return Me.PagesField
        End Get
        Set
            ' The array is compared by reference. Assigning a new array raises PropertyChanged,
            ' but changing elements of the current array in place raises nothing.
            If (Object.ReferenceEquals(Me.PagesField, value) <> true) Then
                Me.PagesField = value
                Me.RaisePropertyChanged("Pages")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Raised by RaisePropertyChanged with the name of the changed property, so bound views can
    ''' refresh that one value.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' One page image. A page is identified by DocId together with PageNo, and its picture is in
''' ImageData.
''' </summary>
<System.Runtime.Serialization.DataContractAttribute(Name:="ImagePage", [Namespace]:="http://schemas.datacontract.org/2004/07/PatentDownloadClient"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
Public Class ImagePage
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' Integer fields keep 0 when the service sends no value.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private DocIdField As Integer
    
    ''' <summary>
    ''' Raw image bytes as delivered by the service; this class does not check or decode them.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ImageDataField() As Byte
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PageNoField As Integer
    
    <Global.System.ComponentModel.BrowsableAttribute(false)>  _
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property DocId() As Integer
        Get
            Return Me.DocIdField
        End Get
        Set
            ' Integer.Equals compares values, so setting the same number again raises no event.
            If (Me.DocIdField.Equals(value) <> true) Then
                Me.DocIdField = value
                Me.RaisePropertyChanged("DocId")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property ImageData() As Byte()
        Get
            Return Me.ImageDataField
        End Get
        Set
            ' As with Pages, only a different array instance counts as a change.
            If (Object.ReferenceEquals(Me.ImageDataField, value) <> true) Then
                Me.ImageDataField = value
                Me.RaisePropertyChanged("ImageData")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property PageNo() As Integer
        Get
            Return Me.PageNoField
        End Get
        Set
            ' Same value check as DocId: assigning an equal page number does not notify.
            If (Me.PageNoField.Equals(value) <> true) Then
                Me.PageNoField = value
                Me.RaisePropertyChanged("PageNo")
            End If
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Result of an all-pages query. It has the same shape as FirstPageQueryResult but a different
''' contract name, so the serializer keeps the two apart.
''' </summary>
<System.Runtime.Serialization.DataContractAttribute(Name:="AllPageQueryResult", [Namespace]:="http://schemas.datacontract.org/2004/07/PatentDownloadClient"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
Public Class AllPageQueryResult
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PagesField() As ImagePage
    
    <Global.System.ComponentModel.BrowsableAttribute(false)>  _
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Pages() As ImagePage()
        Get
            Return Me.PagesField
        End Get
        Set
            ' Reference check: reusing the same array instance raises no notification.
            If (Object.ReferenceEquals(Me.PagesField, value) <> true) Then
                Me.PagesField = value
                Me.RaisePropertyChanged("Pages")
            End If
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Result of an all-figures query, again a single Pages array under its own contract name.
''' </summary>
<System.Runtime.Serialization.DataContractAttribute(Name:="AllFiguresQueryResult", [Namespace]:="http://schemas.datacontract.org/2004/07/PatentDownloadClient"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
Public Class AllFiguresQueryResult
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PagesField() As ImagePage
    
    <Global.System.ComponentModel.BrowsableAttribute(false)>  _
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Pages() As ImagePage()
        Get
            Return Me.PagesField
        End Get
        Set
            ' Notifies only when a different array instance is assigned.
            If (Object.ReferenceEquals(Me.PagesField, value) <> true) Then
                Me.PagesField = value
                Me.RaisePropertyChanged("Pages")
            End If
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Protected, so derived classes can also raise the event for their own properties.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
End Namespace
