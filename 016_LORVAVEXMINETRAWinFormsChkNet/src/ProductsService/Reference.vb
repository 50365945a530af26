Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ProductsService

    ''' <summary>
    ''' Client of the products web service: the products a licence may install, where each version
    ''' is downloaded and what its installation does. The address is the setting
    ''' CHK_NETWinForms_ProductsService_Service.
    ''' </summary>
    <WebServiceBinding(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>
    Public Class Service
        Inherits SoapHttpClientProtocol

        Public Sub New()
            Url = My.MySettings.Default.CHK_NETWinForms_ProductsService_Service
        End Sub

        <SoapDocumentMethod("http://tempuri.org/GetProductos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetProductos(ByVal License As String, ByVal ProjectId As Integer) As CLS_ProductoInfo()
            Dim results() As Object = Invoke("GetProductos", New Object() {License, ProjectId})
            Return CType(results(0), CLS_ProductoInfo())
        End Function

        <SoapDocumentMethod("http://tempuri.org/GetInstalacion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetInstalacion(ByVal Producto As String, ByVal Version As String) As CLS_InstalacionInfo
            Dim results() As Object = Invoke("GetInstalacion", New Object() {Producto, Version})
            Return CType(results(0), CLS_InstalacionInfo)
        End Function

        <SoapDocumentMethod("http://tempuri.org/DeleteProducto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function DeleteProducto(ByVal Producto As String, ByVal VersionAnterior As String, ByVal VersionNueva As String) As Boolean
            Dim results() As Object = Invoke("DeleteProducto", New Object() {Producto, VersionAnterior, VersionNueva})
            Return CBool(results(0))
        End Function

    End Class

    ''' <summary>
    ''' A product that a licence may install, at its latest version.
    ''' </summary>
    <XmlType([Namespace]:="http://tempuri.org/")>
    Public Class CLS_ProductoInfo
        Public Property Id As Integer
        Public Property Nombre As String
        Public Property Version As String
        Public Property Descripcion As String
        Public Property URL As String
        Public Property Ejecutable As String
        Public Property Icono As String
        Public Property FechaExpiracion As Date
    End Class

    ''' <summary>
    ''' One version of a product: where it is downloaded, its files and the rules of its
    ''' installation, and the bulletin to show before updating.
    ''' </summary>
    <XmlType([Namespace]:="http://tempuri.org/")>
    Public Class CLS_InstalacionInfo
        Public Property Producto As String
        Public Property Version As String
        Public Property URLDescarga As String
        Public Property Boletin As String
        Public Property URLBoletin As String
        Public Property Archivos As CLS_ArchivoInfo()
        Public Property Reglas As CLS_ReglaInfo()
    End Class

    ''' <summary>
    ''' A file of a version.
    ''' </summary>
    <XmlType([Namespace]:="http://tempuri.org/")>
    Public Class CLS_ArchivoInfo
        Public Property Nombre As String
        Public Property Version As String
    End Class

    ''' <summary>
    ''' A rule of an installation: its action and the action's parameters (for Install, the
    ''' program to run and its arguments; for DependenceSatellite, the product required).
    ''' </summary>
    <XmlType([Namespace]:="http://tempuri.org/")>
    Public Class CLS_ReglaInfo
        Public Property Accion As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects.EnumActionType
        Public Property Parametros As String
    End Class

End Namespace
