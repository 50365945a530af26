Imports System.Configuration
Imports System.ServiceModel
Imports System.ServiceModel.Configuration

Namespace BusinessLayer
    ''' <summary>
    ''' Channel factory of a WCF contract whose client endpoint is read from the configuration file
    ''' of the library that holds the contract (&lt;library&gt;.dll.config), or else from the
    ''' program's own configuration. The endpoint is the one whose contract is the contract's
    ''' configuration name; its binding is a WSHttpBinding with the binding configuration it names.
    ''' </summary>
    Public Class CLS_CustomChannelFactory(Of T)
        Inherits ChannelFactory(Of T)

        Public Sub New()
            MyBase.New(GetType(T))
            Dim Binding As New WSHttpBinding()
            Dim Address As EndpointAddress = Nothing
            Dim Section As ServiceModelSectionGroup = LoadServiceModel()
            If Section IsNot Nothing Then
                Dim Attribute = CType(System.Attribute.GetCustomAttribute(GetType(T), GetType(ServiceContractAttribute)), ServiceContractAttribute)
                Dim Contract As String = If(Attribute IsNot Nothing AndAlso Not String.IsNullOrEmpty(Attribute.ConfigurationName), Attribute.ConfigurationName, GetType(T).FullName)
                For Each Endpoint As ChannelEndpointElement In Section.Client.Endpoints
                    If Endpoint.Contract = Contract Then
                        Address = New EndpointAddress(Endpoint.Address)
                        If Not String.IsNullOrEmpty(Endpoint.BindingConfiguration) AndAlso Section.Bindings.WSHttpBinding.Bindings.ContainsKey(Endpoint.BindingConfiguration) Then
                            Section.Bindings.WSHttpBinding.Bindings(Endpoint.BindingConfiguration).ApplyConfiguration(Binding)
                        End If
                        Exit For
                    End If
                Next
            End If
            InitializeEndpoint(Binding, Address)
        End Sub

        Private Shared Function LoadServiceModel() As ServiceModelSectionGroup
            Dim LibraryConfig As String = GetType(T).Assembly.Location & ".config"
            Dim Config As System.Configuration.Configuration
            If IO.File.Exists(LibraryConfig) Then
                Config = ConfigurationManager.OpenMappedExeConfiguration(New ExeConfigurationFileMap With {.ExeConfigFilename = LibraryConfig}, ConfigurationUserLevel.None)
            Else
                Config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
            End If
            Return ServiceModelSectionGroup.GetSectionGroup(Config)
        End Function
    End Class
End Namespace
