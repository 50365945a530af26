' Holds the column names for one source format, split into a Header class for document-level
' fields and a Detail class for line fields. Every value is a string constant equal to its member
' name. The classes carry no state and are used only by qualified reference, as Header.Modelo or
' Detail.Tiempo.
Imports System.Data.SqlClient
Imports LORVAVEX.LorvavexCOMDetail
Imports LORVAVEX.LorvavexReportsMasterDetail

Namespace EntityObjects.Interfaces
    Public Class CLS_FilesAgenciasSelneliaInfo


#Region "Mapeo de los campos"

        ' estos son los campos para el encabezado del facturak SELNELIA
        Public Class Header
            ''' <summary>
            ''' The first run of names, up to FhaRecepcionOrd, covers order, customer and vehicle
            ''' data, with one column for each item.
            ''' </summary>
            Public Const FechaDeCierre As String = "FechaDeCierre"
            Public Const AsesorServicio As String = "AsesorServicio"
            Public Const NombreDeCliente As String = "NombreDeCliente"
            Public Const Telefonos As String = "Telefonos"
            Public Const OrdenDeServicio As String = "OrdenDeServicio"
            Public Const FechaDeOrden As String = "FechaDeOrden"
            Public Const ConcecionarioVe As String = "ConcecionarioVe"
            Public Const NoConcesionario As String = "NoConcesionario"
            Public Const NoInventarioInt As String = "NoInventarioInt"
            Public Const Procedencia As String = "Procedencia"
            Public Const CalcomaniaLeg As String = "CalcomaniaLeg"
            Public Const MarcaVehiculo As String = "MarcaVehiculo"
            Public Const FechaVentaAuto As String = "FechaVentaAuto"
            Public Const Modelo As String = "Modelo"
            Public Const Linea As String = "Linea"
            Public Const TipoDeVehiculo As String = "TipoDeVehiculo"
            Public Const Clase As String = "Clase"
            Public Const Placas As String = "Placas"
            Public Const ClaveVehicular As String = "ClaveVehicular"
            Public Const NoDePuertas As String = "NoDePuertas"
            Public Const NoDeCilindros As String = "NoDeCilindros"
            Public Const Capacidad As String = "Capacidad"
            Public Const Combustible As String = "Combustible"
            Public Const Motor As String = "Motor"
            Public Const RegFedVehiculos As String = "RegFedVehiculos"
            Public Const NoDeSerie As String = "NoDeSerie"
            Public Const Kms As String = "Kms"
            Public Const Color As String = "Color"
            Public Const TipoDeOrden As String = "TipoDeOrden"
            Public Const FolAutorizacion As String = "FolAutorizacion"
            Public Const FhaRecepcionOrd As String = "FhaRecepcionOrd"
            ''' <summary>
            ''' C, F, Problema, Causa and Correccion repeat as three numbered sets, 1 to 3, so the
            ''' header has room for exactly three sets. A fourth set would need new constants.
            ''' </summary>
            Public Const C1 As String = "C1"
            Public Const F1 As String = "F1"
            Public Const Problema1 As String = "Problema1"
            Public Const Causa1 As String = "Causa1"
            Public Const Correccion1 As String = "Correccion1"
            Public Const C2 As String = "C2"
            Public Const F2 As String = "F2"
            Public Const Problema2 As String = "Problema2"
            Public Const Causa2 As String = "Causa2"
            Public Const Correccion2 As String = "Correccion2"
            Public Const C3 As String = "C3"
            Public Const F3 As String = "F3"
            Public Const Problema3 As String = "Problema3"
            Public Const Causa3 As String = "Causa3"
            Public Const Correccion3 As String = "Correccion3"
            Public Const FechaPagare As String = "FechaPagare"
            ''' <summary>
            ''' Discount columns repeat for the MO and REF groups: a SubTotal, then two
            ''' SubDesc/PorcDesc pairs numbered 1 and 2.
            ''' </summary>
            Public Const SubTotal_MO As String = "SubTotal_MO"
            Public Const SubDesc1_MO As String = "SubDesc1_MO"
            Public Const PorcDesc1_MO As String = "PorcDesc1_MO"
            Public Const SubDesc2_MO As String = "SubDesc2_MO"
            Public Const PorcDesc2_MO As String = "PorcDesc2_MO"
            Public Const SubTotal_REF As String = "SubTotal_REF"
            Public Const SubDesc1_REF As String = "SubDesc1_REF"
            Public Const PorcDesc1_REF As String = "PorcDesc1_REF"
            Public Const SubDesc2_REF As String = "SubDesc2_REF"
            Public Const PorcDesc2_REF As String = "PorcDesc2_REF"
            ''' <summary>
            ''' Subtotal_TOT uses a lowercase t, unlike SubTotal_MO and SubTotal_REF. Its string
            ''' matches that spelling exactly, which matters wherever lookups compare
            ''' case-sensitively.
            ''' </summary>
            Public Const Subtotal_TOT As String = "Subtotal_TOT"
            Public Const ImporteLetras As String = "ImporteLetras"

        End Class

        ' estos son los valores de la partida del facturak
        Public Class Detail
            ''' <summary>
            ''' These are six line-level names, and none of them repeats a header name, so a header
            ''' key and a detail key never share text.
            ''' </summary>
            Public Const Grupo As String = "Grupo"
            Public Const Factura As String = "Factura"
            Public Const NoDeProblema As String = "NoDeProblema"
            Public Const CodigoOperacion As String = "CodigoOperacion"
            Public Const Tiempo As String = "Tiempo"
            Public Const Mecanico As String = "Mecanico"

        End Class

#End Region

    End Class

End Namespace
