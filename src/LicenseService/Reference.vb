' Defines the data contracts, the message wrappers and a SOAP client for a license web service
' with four operations: refreshing a company's device licenses, getting a next number for a
' device, deleting one license on the server, and asking for the latest gateway version. Each
' operation has a request message that wraps a body class holding the arguments, and a response
' message that wraps a body class holding the result. The client's plain-argument overloads fill a
' new body, wrap it, send it through the explicit interface method to the WCF channel, and return
' the result field of the response body. License_Cls and NextNumber_Cls are the records carried in
' those bodies. Their setters raise PropertyChanged only when the stored value changes, and their
' ExtensionData keeps elements that the type does not define.
Namespace LicenseService

    ''' <summary>
    ''' One license record per device, used in the lists exchanged by RefreshCompanyLicense and as
    ''' the single license sent to DeleteInServer. DataContractSerializer writes members without an
    ''' Order first, sorted by name, and then the ordered ones by ascending Order. The element order
    ''' is therefore DeviceID, Platform, Model (2), DeviceVersion (3), SoftwareVersion (4),
    ''' ExpiringDate (5), LastRenew (6), Encrypt (7), Digit (8), Respon (9), IsDeleted (10).
    ''' Changing an Order value or a property name changes the XML, and the service must then agree
    ''' with it.
    ''' </summary>
    <System.Serializable(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="License_Cls", [Namespace]:="http://tempuri.org/")>  _
    Public Class License_Cls
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Holds incoming XML elements that this contract does not define, so that sending the
        ''' object back can include them again. NonSerialized leaves it out when the class goes
        ''' through runtime serialization under its Serializable attribute; that path does not touch
        ''' the data contract stream.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Under runtime serialization, OptionalField lets a stream that lacks this field still
        ''' deserialize, leaving the field Nothing. The other string fields below use the same
        ''' attribute for the same reason.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DeviceIDField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PlatformField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ModelField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DeviceVersionField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SoftwareVersionField As String

        ''' <summary>
        ''' Unlike the string fields, this field has no OptionalField, which matches the IsRequired
        ''' flag on its property. It starts at the Date default until it is set or deserialized.
        ''' </summary>
        Private ExpiringDateField As Date

        ''' <summary>
        ''' The same rules as ExpiringDateField apply here: the field is required in the contract
        ''' and has no OptionalField.
        ''' </summary>
        Private LastRenewField As Date

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EncryptField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DigitField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ResponField As String

        ''' <summary>
        ''' Defaults to False. The property marks it as required, so it is written and expected even
        ''' when False.
        ''' </summary>
        Private IsDeletedField As Boolean

        ''' <summary>
        ''' The serializer stores unknown elements here during deserialization and writes them back
        ''' during serialization. Application code normally leaves it alone.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal Value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = Value
            End Set
        End Property

        ''' <summary>
        ''' With EmitDefaultValue false, a DeviceID of Nothing is left out of the XML instead of
        ''' being written as a nil element. Having no Order puts it ahead of every ordered member.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property DeviceID() As String
            Get
                Return Me.DeviceIDField
            End Get
            Set
                ' ReferenceEquals compares object identity, not text. Assigning an equal string
                ' held in a different instance still stores it and raises the event. Assigning the
                ' same instance again, or Nothing when the field is already Nothing, raises
                ' nothing. The other string setters in this file follow the same rule.
                If (Object.ReferenceEquals(Me.DeviceIDField, value) <> true) Then
                    Me.DeviceIDField = value
                    Me.RaisePropertyChanged("DeviceID")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Platform also has no Order, so it is written right after DeviceID, because unordered
        ''' members are sorted by name.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property Platform() As String
            Get
                Return Me.PlatformField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PlatformField, value) <> true) Then
                    Me.PlatformField = value
                    Me.RaisePropertyChanged("Platform")
                End If
            End Set
        End Property

        ''' <summary>
        ''' There is no Order 0 or 1 in this type. Only the relative size of the Order values
        ''' matters, so Model is the first ordered member.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Property Model() As String
            Get
                Return Me.ModelField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ModelField, value) <> true) Then
                    Me.ModelField = value
                    Me.RaisePropertyChanged("Model")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Property DeviceVersion() As String
            Get
                Return Me.DeviceVersionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DeviceVersionField, value) <> true) Then
                    Me.DeviceVersionField = value
                    Me.RaisePropertyChanged("DeviceVersion")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public Property SoftwareVersion() As String
            Get
                Return Me.SoftwareVersionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SoftwareVersionField, value) <> true) Then
                    Me.SoftwareVersionField = value
                    Me.RaisePropertyChanged("SoftwareVersion")
                End If
            End Set
        End Property

        ''' <summary>
        ''' IsRequired makes deserialization fail when the element is missing. A required member is
        ''' also always written, so a value that was never set is sent as the Date default and not
        ''' left out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=5)>  _
        Public Property ExpiringDate() As Date
            Get
                Return Me.ExpiringDateField
            End Get
            Set
                ' Date.Equals compares tick counts and ignores Kind. Assigning the same moment
                ' with only a different Kind therefore neither stores the new value nor raises
                ' PropertyChanged.
                If (Me.ExpiringDateField.Equals(value) <> true) Then
                    Me.ExpiringDateField = value
                    Me.RaisePropertyChanged("ExpiringDate")
                End If
            End Set
        End Property

        ''' <summary>
        ''' LastRenew follows the same required rules as ExpiringDate and comes right after it at
        ''' Order 6.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=6)>  _
        Public Property LastRenew() As Date
            Get
                Return Me.LastRenewField
            End Get
            Set
                If (Me.LastRenewField.Equals(value) <> true) Then
                    Me.LastRenewField = value
                    Me.RaisePropertyChanged("LastRenew")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Optional strings at Orders 7 to 9 follow. Each is left out of the XML when Nothing and
        ''' raises PropertyChanged only when the reference changes.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public Property Encrypt() As String
            Get
                Return Me.EncryptField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EncryptField, value) <> true) Then
                    Me.EncryptField = value
                    Me.RaisePropertyChanged("Encrypt")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public Property Digit() As String
            Get
                Return Me.DigitField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DigitField, value) <> true) Then
                    Me.DigitField = value
                    Me.RaisePropertyChanged("Digit")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Respon is the last optional string at Order 9. Its setter uses the same reference check
        ''' as the other string properties.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=9)>  _
        Public Property Respon() As String
            Get
                Return Me.ResponField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ResponField, value) <> true) Then
                    Me.ResponField = value
                    Me.RaisePropertyChanged("Respon")
                End If
            End Set
        End Property

        ''' <summary>
        ''' IsDeleted is required and always written, so a False value is still sent to the service.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=10)>  _
        Public Property IsDeleted() As Boolean
            Get
                Return Me.IsDeletedField
            End Get
            Set
                ' For a Boolean, Equals compares values, so setting the current value again raises
                ' nothing.
                If (Me.IsDeletedField.Equals(value) <> true) Then
                    Me.IsDeletedField = value
                    Me.RaisePropertyChanged("IsDeleted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Binding or UI code can listen here. Each setter raises the event only after it has
        ''' stored a value that differs from the old one.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The name passed in must match the property's name exactly for bound listeners to
        ''' refresh. In VB, RaiseEvent does nothing when no handler is attached, so no null check is
        ''' needed. Protected lets derived classes raise the event for their own members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' This record is the result of GetNextNumber, with two optional strings. NextNumber has no
    ''' Order, so it is written before Message at Order 1. Both are left out when Nothing.
    ''' </summary>
    <System.Serializable(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="NextNumber_Cls", [Namespace]:="http://tempuri.org/")>  _
    Public Class NextNumber_Cls
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' As in License_Cls, this field keeps unknown elements for round-tripping and is left out
        ''' of runtime serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NextNumberField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MessageField As String

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal Value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = Value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property NextNumber() As String
            Get
                Return Me.NextNumberField
            End Get
            Set
                ' The reference check means a new string instance with the same text still raises
                ' PropertyChanged("NextNumber").
                If (Object.ReferenceEquals(Me.NextNumberField, value) <> true) Then
                    Me.NextNumberField = value
                    Me.RaisePropertyChanged("NextNumber")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Property Message() As String
            Get
                Return Me.MessageField
            End Get
            Set
                ' The same rule applies to Message: only a different reference is stored and
                ' reported.
                If (Object.ReferenceEquals(Me.MessageField, value) <> true) Then
                    Me.MessageField = value
                    Me.RaisePropertyChanged("Message")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The contract has the same event rules as License_Cls: no handlers means no effect, and
        ''' names must match the properties.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' IsWrapped false leaves out any extra wrapper element. The Body member itself becomes the
    ''' root of the SOAP body, under the element name given on the field. The body class's data
    ''' members then appear as its children in their Order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class RefreshCompanyLicenseRequest

        ''' <summary>
        ''' This element name must match the operation's request element that the service expects,
        ''' or the service will not recognize the call.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="RefreshCompanyLicense", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As RefreshCompanyLicenseRequestBody

        ''' <summary>
        ''' An empty constructor. Body stays Nothing until it is assigned, as the client's overloads
        ''' do right after construction.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal Body As RefreshCompanyLicenseRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    ''' <summary>
    ''' The arguments of RefreshCompanyLicense are written in the order license list (0), register
    ''' number (1), company name (2).
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class RefreshCompanyLicenseRequestBody

        ''' <summary>
        ''' A list of Nothing is left out of the XML, while an empty list is sent as an empty
        ''' element. The service can tell these two cases apart.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public AllObj_License As System.Collections.Generic.List(Of License_Cls)

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public str_RegisterNo As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public str_CompanyName As String

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' The caller's list reference is stored as given. Changes to the list before the call is
        ''' sent will therefore be serialized.
        ''' </summary>
        Public Sub New(ByVal AllObj_License As System.Collections.Generic.List(Of License_Cls), ByVal str_RegisterNo As String, ByVal str_CompanyName As String)
            MyBase.New
            Me.AllObj_License = AllObj_License
            Me.str_RegisterNo = str_RegisterNo
            Me.str_CompanyName = str_CompanyName
        End Sub
    End Class

    ''' <summary>
    ''' This is the unwrapped response whose single body element must be named
    ''' RefreshCompanyLicenseResponse for the reply to be read into Body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class RefreshCompanyLicenseResponse

        <System.ServiceModel.MessageBodyMemberAttribute(Name:="RefreshCompanyLicenseResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As RefreshCompanyLicenseResponseBody

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal Body As RefreshCompanyLicenseResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class RefreshCompanyLicenseResponseBody

        ''' <summary>
        ''' The license list returned by the service. It stays Nothing when the reply has no such
        ''' element, and the client overload passes that Nothing straight to its caller.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public RefreshCompanyLicenseResult As System.Collections.Generic.List(Of License_Cls)

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal RefreshCompanyLicenseResult As System.Collections.Generic.List(Of License_Cls))
            MyBase.New
            Me.RefreshCompanyLicenseResult = RefreshCompanyLicenseResult
        End Sub
    End Class

    ''' <summary>
    ''' The request message for GetNextNumber, built the same way as the other request wrappers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetNextNumberRequest

        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetNextNumber", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As GetNextNumberRequestBody

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal Body As GetNextNumberRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    ''' <summary>
    ''' The seven device and company strings are written in Orders 0 to 6. Here the company name (5)
    ''' comes before the register number (6), which is the reverse of the order in the refresh and
    ''' delete bodies. Positional arguments must follow each constructor's own parameter list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class GetNextNumberRequestBody

        ''' <summary>
        ''' Every member of this body is left out when Nothing, so a missing argument reaches the
        ''' service as an absent element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public str_DeviceID As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public str_Platform As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public str_Model As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public str_DeviceVersion As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public str_SoftwareVersion As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public str_CompanyName As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public str_RegisterNo As String

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' The parameter order matches the Order values one to one, which makes swapping two
        ''' adjacent strings an easy mistake.
        ''' </summary>
        Public Sub New(ByVal str_DeviceID As String, ByVal str_Platform As String, ByVal str_Model As String, ByVal str_DeviceVersion As String, ByVal str_SoftwareVersion As String, ByVal str_CompanyName As String, ByVal str_RegisterNo As String)
            MyBase.New
            Me.str_DeviceID = str_DeviceID
            Me.str_Platform = str_Platform
            Me.str_Model = str_Model
            Me.str_DeviceVersion = str_DeviceVersion
            Me.str_SoftwareVersion = str_SoftwareVersion
            Me.str_CompanyName = str_CompanyName
            Me.str_RegisterNo = str_RegisterNo
        End Sub
    End Class

    ''' <summary>
    ''' The response wrapper for GetNextNumber. Its body element name must match the service's
    ''' reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetNextNumberResponse

        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetNextNumberResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As GetNextNumberResponseBody

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal Body As GetNextNumberResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class GetNextNumberResponseBody

        ''' <summary>
        ''' A single NextNumber_Cls. It is Nothing when the reply leaves the element out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetNextNumberResult As NextNumber_Cls

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal GetNextNumberResult As NextNumber_Cls)
            MyBase.New
            Me.GetNextNumberResult = GetNextNumberResult
        End Sub
    End Class

    ''' <summary>
    ''' The request message for DeleteInServer. It carries one license, not a list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class DeleteInServerRequest

        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteInServer", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As DeleteInServerRequestBody

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal Body As DeleteInServerRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class DeleteInServerRequestBody

        ''' <summary>
        ''' The license record to delete. It is serialized with the full License_Cls contract, so
        ''' its required dates and IsDeleted flag are always sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Obj_License As License_Cls

        ''' <summary>
        ''' The register number is Order 1 and the company name is Order 2, the same order as in
        ''' RefreshCompanyLicenseRequestBody.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public str_RegisterNo As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public str_CompanyName As String

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal Obj_License As License_Cls, ByVal str_RegisterNo As String, ByVal str_CompanyName As String)
            MyBase.New
            Me.Obj_License = Obj_License
            Me.str_RegisterNo = str_RegisterNo
            Me.str_CompanyName = str_CompanyName
        End Sub
    End Class

    ''' <summary>
    ''' The response wrapper for DeleteInServer. Its body holds a single string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class DeleteInServerResponse

        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteInServerResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As DeleteInServerResponseBody

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal Body As DeleteInServerResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class DeleteInServerResponseBody

        ''' <summary>
        ''' The service's reply text for the delete. This code does not interpret it, and the client
        ''' overload returns it unchanged.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public DeleteInServerResult As String

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal DeleteInServerResult As String)
            MyBase.New
            Me.DeleteInServerResult = DeleteInServerResult
        End Sub
    End Class

    ''' <summary>
    ''' The request message for GetLatestGatewayVersion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetLatestGatewayVersionRequest

        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetLatestGatewayVersion", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As GetLatestGatewayVersionRequestBody

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal Body As GetLatestGatewayVersionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class GetLatestGatewayVersionRequestBody

        ''' <summary>
        ''' In this body the company name comes first (0), then the register number (1), then the
        ''' installed version (2).
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public str_CompanyName As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public str_RegisterNo As String

        ''' <summary>
        ''' The version currently installed on the caller's side, sent as free text. Nothing leaves
        ''' the element out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public str_CurrentInstallVersion As String

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal str_CompanyName As String, ByVal str_RegisterNo As String, ByVal str_CurrentInstallVersion As String)
            MyBase.New
            Me.str_CompanyName = str_CompanyName
            Me.str_RegisterNo = str_RegisterNo
            Me.str_CurrentInstallVersion = str_CurrentInstallVersion
        End Sub
    End Class

    ''' <summary>
    ''' The response wrapper for GetLatestGatewayVersion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetLatestGatewayVersionResponse

        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetLatestGatewayVersionResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As GetLatestGatewayVersionResponseBody

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal Body As GetLatestGatewayVersionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class GetLatestGatewayVersionResponseBody

        ''' <summary>
        ''' The latest version reported by the service, as a string. It is Nothing if the reply
        ''' leaves the element out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetLatestGatewayVersionResult As String

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal GetLatestGatewayVersionResult As String)
            MyBase.New
            Me.GetLatestGatewayVersionResult = GetLatestGatewayVersionResult
        End Sub
    End Class

    ''' <summary>
    ''' A WCF client for the four operations. ClientBase builds the channel from the endpoint
    ''' configuration or from the given binding and address, and exposes it as Channel. Each
    ''' operation comes in two forms. One form takes and returns whole message objects and sends
    ''' them on Channel. The other form takes plain arguments and builds the messages around that
    ''' first form. Communication errors raised by the channel reach the caller, because no overload
    ''' catches them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class LicenseServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of drabeLia.LicenseService.LicenseServiceSoap)
        Implements drabeLia.LicenseService.LicenseServiceSoap

        ''' <summary>
        ''' With no arguments, ClientBase looks up the endpoint for this contract in configuration.
        ''' That lookup fails if none or more than one matching endpoint is configured.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Selects a named endpoint from configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Uses the named endpoint's binding and settings, but sends to the given address instead
        ''' of the configured one.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' This form is the same as the previous one, but takes the address as an EndpointAddress.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Uses no configuration at all: the caller supplies both the binding and the address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' The message form passes the request to the channel unchanged and returns the channel's
        ''' response object.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function RefreshCompanyLicense(ByVal request As RefreshCompanyLicenseRequest) As RefreshCompanyLicenseResponse Implements drabeLia.LicenseService.LicenseServiceSoap.RefreshCompanyLicense
            Return MyBase.Channel.RefreshCompanyLicense(request)
        End Function

        ''' <summary>
        ''' Fills a new request body with the three arguments, sends it, and returns only the
        ''' license list from the reply. The reply's list is Nothing if the service left it out.
        ''' </summary>
        Public Function RefreshCompanyLicense(ByVal AllObj_License As System.Collections.Generic.List(Of License_Cls), ByVal str_RegisterNo As String, ByVal str_CompanyName As String) As System.Collections.Generic.List(Of License_Cls)
            Dim inValue As RefreshCompanyLicenseRequest = New RefreshCompanyLicenseRequest()
            inValue.Body = New RefreshCompanyLicenseRequestBody()
            inValue.Body.AllObj_License = AllObj_License
            inValue.Body.str_RegisterNo = str_RegisterNo
            inValue.Body.str_CompanyName = str_CompanyName
            ' Casting Me to the interface dispatches to the message-form method above, so every
            ' call goes through Channel.
            Dim retVal As RefreshCompanyLicenseResponse = CType(Me,LicenseServiceSoap).RefreshCompanyLicense(inValue)
            Return retVal.Body.RefreshCompanyLicenseResult
        End Function

        ''' <summary>
        ''' The message form of GetNextNumber sends the request straight on the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextNumber(ByVal request As GetNextNumberRequest) As GetNextNumberResponse Implements drabeLia.LicenseService.LicenseServiceSoap.GetNextNumber
            Return MyBase.Channel.GetNextNumber(request)
        End Function

        ''' <summary>
        ''' The arguments are copied into the body fields one by one, in the same order as the
        ''' body's Order values. The call returns the NextNumber_Cls from the reply.
        ''' </summary>
        Public Function GetNextNumber(ByVal str_DeviceID As String, ByVal str_Platform As String, ByVal str_Model As String, ByVal str_DeviceVersion As String, ByVal str_SoftwareVersion As String, ByVal str_CompanyName As String, ByVal str_RegisterNo As String) As NextNumber_Cls
            Dim inValue As GetNextNumberRequest = New GetNextNumberRequest()
            inValue.Body = New GetNextNumberRequestBody()
            inValue.Body.str_DeviceID = str_DeviceID
            inValue.Body.str_Platform = str_Platform
            inValue.Body.str_Model = str_Model
            inValue.Body.str_DeviceVersion = str_DeviceVersion
            inValue.Body.str_SoftwareVersion = str_SoftwareVersion
            inValue.Body.str_CompanyName = str_CompanyName
            inValue.Body.str_RegisterNo = str_RegisterNo
            ' The call goes through the interface to the message-form method, the same way as in
            ' RefreshCompanyLicense.
            Dim retVal As GetNextNumberResponse = CType(Me,LicenseServiceSoap).GetNextNumber(inValue)
            Return retVal.Body.GetNextNumberResult
        End Function

        ''' <summary>
        ''' The message form of DeleteInServer sends the request straight on the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DeleteInServer(ByVal request As DeleteInServerRequest) As DeleteInServerResponse Implements drabeLia.LicenseService.LicenseServiceSoap.DeleteInServer
            Return MyBase.Channel.DeleteInServer(request)
        End Function

        ''' <summary>
        ''' Sends one license together with the register number and company name, and returns the
        ''' service's string reply.
        ''' </summary>
        Public Function DeleteInServer(ByVal Obj_License As License_Cls, ByVal str_RegisterNo As String, ByVal str_CompanyName As String) As String
            Dim inValue As DeleteInServerRequest = New DeleteInServerRequest()
            inValue.Body = New DeleteInServerRequestBody()
            inValue.Body.Obj_License = Obj_License
            inValue.Body.str_RegisterNo = str_RegisterNo
            inValue.Body.str_CompanyName = str_CompanyName
            Dim retVal As DeleteInServerResponse = CType(Me,LicenseServiceSoap).DeleteInServer(inValue)
            Return retVal.Body.DeleteInServerResult
        End Function

        ''' <summary>
        ''' The message form of GetLatestGatewayVersion sends the request straight on the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetLatestGatewayVersion(ByVal request As GetLatestGatewayVersionRequest) As GetLatestGatewayVersionResponse Implements drabeLia.LicenseService.LicenseServiceSoap.GetLatestGatewayVersion
            Return MyBase.Channel.GetLatestGatewayVersion(request)
        End Function

        ''' <summary>
        ''' The parameters here start with the company name and then the register number, unlike
        ''' DeleteInServer and RefreshCompanyLicense, matching this operation's body order. The call
        ''' returns the version string from the reply.
        ''' </summary>
        Public Function GetLatestGatewayVersion(ByVal str_CompanyName As String, ByVal str_RegisterNo As String, ByVal str_CurrentInstallVersion As String) As String
            Dim inValue As GetLatestGatewayVersionRequest = New GetLatestGatewayVersionRequest()
            inValue.Body = New GetLatestGatewayVersionRequestBody()
            inValue.Body.str_CompanyName = str_CompanyName
            inValue.Body.str_RegisterNo = str_RegisterNo
            inValue.Body.str_CurrentInstallVersion = str_CurrentInstallVersion
            Dim retVal As GetLatestGatewayVersionResponse = CType(Me,LicenseServiceSoap).GetLatestGatewayVersion(inValue)
            Return retVal.Body.GetLatestGatewayVersionResult
        End Function
    End Class
End Namespace
