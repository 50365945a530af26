' Client-side data contracts and a WCF proxy: ConnectionInfo and ContactInfo are what the
' DataContractSerializer fills from service replies and writes into requests, and ServiceClient
' forwards each call to the channel that ClientBase opens. A caller creates a ServiceClient, calls
' a method, and gets back new ContactInfo or ConnectionInfo objects whose properties were set
' during deserialization. Both data classes raise PropertyChanged when a setter stores a different
' value, so they can drive WinForms data binding. Members that the service sends but these classes
' don't declare are kept in ExtensionData and go back out when the same object is sent again.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace GuardataService

    ''' <summary>
    ''' The serializer matches the contract Name and Namespace in this attribute on the wire, not
    ''' the class name, so the class can be renamed without changing the message format, while
    ''' editing these strings changes which incoming elements match.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="ConnectionInfo", [Namespace]:="http://schemas.datacontract.org/2004/07/GuardataWcfService.EntityObjects"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    Public Class ConnectionInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' NonSerialized keeps the round-trip bag out of binary serialization driven by the
        ''' Serializable attribute; the DataContractSerializer reaches it through
        ''' IExtensibleDataObject instead.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets binary deserialization accept a stream that lacks this field, leaving
        ''' it Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LoginField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PasswordField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ServerField As String

        ''' <summary>
        ''' Browsable(False) hides the bag from the WinForms property grid; unlike the data members,
        ''' its setter stores the value without raising PropertyChanged.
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
        Public Property Login() As String
            Get
                Return Me.LoginField
            End Get
            Set
                ' ReferenceEquals compares string instances, not text: assigning the same
                ' instance, or Nothing over Nothing, raises nothing, but assigning an equal string
                ' built separately, such as "srv" read back from a TextBox while the field already
                ' holds "srv", still stores it and raises PropertyChanged.
                If (Object.ReferenceEquals(Me.LoginField, value) <> true) Then
                    Me.LoginField = value
                    Me.RaisePropertyChanged("Login")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Password() As String
            Get
                Return Me.PasswordField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PasswordField, value) <> true) Then
                    Me.PasswordField = value
                    Me.RaisePropertyChanged("Password")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Server() As String
            Get
                Return Me.ServerField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ServerField, value) <> true) Then
                    Me.ServerField = value
                    Me.RaisePropertyChanged("Server")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Declared as a VB event, so the RaiseEvent below does nothing when no handler is attached
        ''' and needs no null check.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so a derived class can raise notifications for its own properties; the name
        ''' passed must match the property name for a binding to refresh the right control.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Same pattern as ConnectionInfo with six members; Id and IsActivated are value types, so when
    ''' the reply omits them they read as 0 and False rather than Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="ContactInfo", [Namespace]:="http://schemas.datacontract.org/2004/07/GuardataWcfService.EntityObjects"),  _
     System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ContactInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EmailField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IdField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IsActivatedField As Boolean

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PasswordField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UserNameField As String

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
        Public Property Email() As String
            Get
                Return Me.EmailField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EmailField, value) <> true) Then
                    Me.EmailField = value
                    Me.RaisePropertyChanged("Email")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As Integer
            Get
                Return Me.IdField
            End Get
            Set
                ' Value types compare with Equals, so setting Id to 5 when it already holds 5
                ' raises nothing, while setting 5 over 0 stores the value and notifies.
                If (Me.IdField.Equals(value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IsActivated() As Boolean
            Get
                Return Me.IsActivatedField
            End Get
            Set
                If (Me.IsActivatedField.Equals(value) <> true) Then
                    Me.IsActivatedField = value
                    Me.RaisePropertyChanged("IsActivated")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Password() As String
            Get
                Return Me.PasswordField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PasswordField, value) <> true) Then
                    Me.PasswordField = value
                    Me.RaisePropertyChanged("Password")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property UserName() As String
            Get
                Return Me.UserNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.UserNameField, value) <> true) Then
                    Me.UserNameField = value
                    Me.RaisePropertyChanged("UserName")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Typed proxy on ClientBase that implements the service contract interface; with no
    ''' constructor declared, only the parameterless one exists, and it takes the endpoint for the
    ''' contract from application configuration. Each method below is a blocking call through
    ''' MyBase.Channel, which ClientBase creates and opens on first use; transport failures and
    ''' service faults surface as exceptions from that call, and a faulted client can't carry
    ''' further calls.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ServiceClient
        Inherits System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.IService)
        Implements LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.IService

        Public Sub DoWork() Implements LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.IService.DoWork
            MyBase.Channel.DoWork
        End Sub

        Public Function HelloWorld() As String Implements LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.IService.HelloWorld
            Return MyBase.Channel.HelloWorld
        End Function

        ''' <summary>
        ''' The user string goes to the service unchanged; the ContactInfo returned is a new object
        ''' deserialized from the reply, so changing its properties has no effect on the service by
        ''' itself.
        ''' </summary>
        Public Function GetUser(ByVal User As String) As LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.ContactInfo Implements LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.IService.GetUser
            Return MyBase.Channel.GetUser(User)
        End Function

        Public Function GetUserById(ByVal UserId As Integer) As LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.ContactInfo Implements LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.IService.GetUserById
            Return MyBase.Channel.GetUserById(UserId)
        End Function

        ''' <summary>
        ''' Takes the numeric id the same way GetUserById does and returns a ContactInfo built from
        ''' the reply; any change of state happens on the service side.
        ''' </summary>
        Public Function ActivateUser(ByVal UserId As Integer) As LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.ContactInfo Implements LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.IService.ActivateUser
            Return MyBase.Channel.ActivateUser(UserId)
        End Function

        Public Function ContactConfigurationIsValid(ByVal ContactInfo As LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.ContactInfo) As Boolean Implements LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.IService.ContactConfigurationIsValid
            Return MyBase.Channel.ContactConfigurationIsValid(ContactInfo)
        End Function

        ''' <summary>
        ''' ContactEmailExists and ContactUserNameExists each cost one round trip, and nothing here
        ''' ties their answer to a later SaveContact, so the answer can be out of date by the time
        ''' that call is sent.
        ''' </summary>
        Public Function ContactEmailExists(ByVal Email As String) As Boolean Implements LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.IService.ContactEmailExists
            Return MyBase.Channel.ContactEmailExists(Email)
        End Function

        Public Function ContactUserNameExists(ByVal UserName As String) As Boolean Implements LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.IService.ContactUserNameExists
            Return MyBase.Channel.ContactUserNameExists(UserName)
        End Function

        ''' <summary>
        ''' Sends the whole ContactInfo, including anything held in its ExtensionData, and returns
        ''' the Integer from the reply as is.
        ''' </summary>
        Public Function SaveContact(ByVal ContactInfo As LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.ContactInfo) As Integer Implements LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.IService.SaveContact
            Return MyBase.Channel.SaveContact(ContactInfo)
        End Function

        Public Function RegisterGuardataPurchase(ByVal GuardataUserId As Integer, ByVal LicenseOrderId As Integer) As Boolean Implements LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.IService.RegisterGuardataPurchase
            Return MyBase.Channel.RegisterGuardataPurchase(GuardataUserId, LicenseOrderId)
        End Function

        ''' <summary>
        ''' Takes no arguments and returns a ConnectionInfo with Login, Password and Server exactly
        ''' as the service filled them.
        ''' </summary>
        Public Function GetGuardataConnectionInfo() As LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.ConnectionInfo Implements LORVAVEX.MINETRA.WinForms.Chk_Net.GuardataService.IService.GetGuardataConnectionInfo
            Return MyBase.Channel.GetGuardataConnectionInfo
        End Function
    End Class

End Namespace
