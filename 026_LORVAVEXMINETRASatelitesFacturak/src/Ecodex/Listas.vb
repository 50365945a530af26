' The list types of the Ecodex contracts (the generated collection contracts that the service
' references use and that were missing), one per service namespace.

Namespace Ecodex.Real.Clientes
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ListaCertificados", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ItemName:="CertificadoCargado"),
     System.SerializableAttribute()>
    Public Class ListaCertificados
        Inherits System.Collections.Generic.List(Of CertificadoCargado)
    End Class
End Namespace

Namespace Ecodex.Test.Clientes
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ListaCertificados", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ItemName:="CertificadoCargado"),
     System.SerializableAttribute()>
    Public Class ListaCertificados
        Inherits System.Collections.Generic.List(Of CertificadoCargado)
    End Class
End Namespace

Namespace Ecodex.Real.Timbrado
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="AdvertenciasValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ItemName:="AdvertenciaValidacion"),
     System.SerializableAttribute()>
    Public Class AdvertenciasValidacion
        Inherits System.Collections.Generic.List(Of AdvertenciaValidacion)
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ListaResultadoCancelacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ItemName:="ResultadoCancelacion"),
     System.SerializableAttribute()>
    Public Class ListaResultadoCancelacion
        Inherits System.Collections.Generic.List(Of ResultadoCancelacion)
    End Class
End Namespace

Namespace Ecodex.Test.Timbrado
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="AdvertenciasValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ItemName:="AdvertenciaValidacion"),
     System.SerializableAttribute()>
    Public Class AdvertenciasValidacion
        Inherits System.Collections.Generic.List(Of AdvertenciaValidacion)
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ListaResultadoCancelacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ItemName:="ResultadoCancelacion"),
     System.SerializableAttribute()>
    Public Class ListaResultadoCancelacion
        Inherits System.Collections.Generic.List(Of ResultadoCancelacion)
    End Class
End Namespace
