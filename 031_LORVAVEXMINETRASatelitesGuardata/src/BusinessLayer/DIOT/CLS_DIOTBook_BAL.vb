Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports Functions = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports CLS_Template = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.DIOT
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT

Namespace BusinessLayer.DIOT

    ''' <summary>
    ''' One book of the customs declarations (pedimentos) that CLS_DIOT_BAL imports from the SAT data
    ''' files (.asc): its template has one field per property of the record class but Id, in the order
    ''' they are declared, which is the order of the fields in the file. Rows and records meet by
    ''' column name.
    ''' </summary>
    Public MustInherit Class CLS_DIOTBook_BAL(Of TInfo As New)

        Public MustOverride ReadOnly Property BookName As String
        Public Const TemplateVersion As String = "1.0.0.0"

        Private Shared Function Fields() As PropertyInfo()
            Return GetType(TInfo).GetProperties().Where(Function(p) p.CanWrite AndAlso p.Name <> "Id").OrderBy(Function(p) p.MetadataToken).ToArray()
        End Function

        Private Shared Function FieldType(p As PropertyInfo) As String
            If p.PropertyType Is GetType(Date) Then Return "FECHA"
            If p.PropertyType Is GetType(String) Then Return "TEXTO"
            Return "NUMERO"
        End Function

        Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim result As New CLS_Template_Field_Collection
            Dim index As Integer = 0
            For Each p As PropertyInfo In Fields()
                index += 1
                result.Add(New CLS_Template_Fields With {.BaseField = index, .TabIndex = index, .Coord_X = 5, .Coord_Y = 5 + (index - 1) * 20,
                           .FieldName = p.Name, .Description = p.Name, .FieldType = FieldType(p), .Length = If(p.PropertyType Is GetType(String), 250, 0),
                           .SectionType = "E"c, .Width = 150})
            Next
            Return result
        End Function

        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.Name = BookName, .Description = BookName, .IsForModule = True}
            Dim template As New CLS_Template With {.Description = BookName, .Fields = GetTemplateFieldCollection(), .Version = TemplateVersion}
            Return New CLS_BookStructure(AssemblyName, book, BookName, template)
        End Function

        ''' <summary>A record from a row that holds the template's columns; empty and DBNull cells are left at their default.</summary>
        Public Overridable Function GetEntityObject(row As DataRow) As TInfo
            Dim info As New TInfo
            For Each p As PropertyInfo In Fields()
                If Not row.Table.Columns.Contains(p.Name) OrElse IsDBNull(row(p.Name)) OrElse String.IsNullOrWhiteSpace(row(p.Name).ToString) Then Continue For
                p.SetValue(info, Convert.ChangeType(row(p.Name), p.PropertyType, Globalization.CultureInfo.InvariantCulture))
            Next
            Return info
        End Function

        ''' <summary>Adds the record to the book; returns its document number.</summary>
        Public Overridable Function Save(info As TInfo) As Integer
            Dim values As New List(Of CLS_FieldValues)
            For Each p As PropertyInfo In Fields()
                values.Add(New CLS_FieldValues(p.Name, p.GetValue(info)))
            Next
            Return Functions.InsertinBook(BookName, values)
        End Function

    End Class

    Public Class CLS_DatosGenerales_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_DatosGenerales_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_DatosGenerales"
            End Get
        End Property

        Public Overrides Function GetEntityObject(row As DataRow) As CLS_DatosGenerales_Info
            Return New CLS_DatosGenerales_DAL().GetEntityObject(row)
        End Function

        Public Overrides Function Save(info As CLS_DatosGenerales_Info) As Integer
            Return New CLS_DatosGenerales_DAL().Insert(info)
        End Function
    End Class

    Public Class CLS_TransporteMercancias_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_TransporteMercancias_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_TransporteMercancias"
            End Get
        End Property
    End Class

    Public Class CLS_Guias_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_Guias_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_Guias"
            End Get
        End Property
    End Class

    Public Class CLS_Contenedores_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_Contenedores_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_Contenedores"
            End Get
        End Property
    End Class

    Public Class CLS_Facturas_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_Facturas_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_Facturas"
            End Get
        End Property

        Public Overrides Function GetEntityObject(row As DataRow) As CLS_Facturas_Info
            Return New CLS_Facturas_DAL().GetEntityObject(row)
        End Function

        Public Overrides Function Save(info As CLS_Facturas_Info) As Integer
            Return New CLS_Facturas_DAL().Insert(info)
        End Function
    End Class

    Public Class CLS_FechaPedimento_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_FechaPedimento_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_FechaPedimento"
            End Get
        End Property
    End Class

    Public Class CLS_CasosPedimento_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_CasosPedimento_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_CasosPedimento"
            End Get
        End Property
    End Class

    Public Class CLS_CuentasAduanerasGarantia_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_CuentasAduanerasGarantia_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_CuentasAduanerasGarantia"
            End Get
        End Property
    End Class

    Public Class CLS_TasasPedimento_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_TasasPedimento_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_TasasPedimento"
            End Get
        End Property
    End Class

    Public Class CLS_ContribucionesPedimento_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_ContribucionesPedimento_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_ContribucionesPedimento"
            End Get
        End Property

        Public Overrides Function GetEntityObject(row As DataRow) As CLS_ContribucionesPedimento_Info
            Return New CLS_ContribucionesPedimento_DAL().GetEntityObject(row)
        End Function

        Public Overrides Function Save(info As CLS_ContribucionesPedimento_Info) As Integer
            Return New CLS_ContribucionesPedimento_DAL().Insert(info)
        End Function
    End Class

    Public Class CLS_ObservacionesPedimento_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_ObservacionesPedimento_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_ObservacionesPedimento"
            End Get
        End Property
    End Class

    Public Class CLS_DescargoMercancias_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_DescargoMercancias_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_DescargoMercancias"
            End Get
        End Property
    End Class

    Public Class CLS_DestinatariosMercancia_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_DestinatariosMercancia_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_DestinatariosMercancia"
            End Get
        End Property
    End Class

    Public Class CLS_Partidas_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_Partidas_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_Partidas"
            End Get
        End Property

        Public Overrides Function GetEntityObject(row As DataRow) As CLS_Partidas_Info
            Return New CLS_Partidas_DAL().GetEntityObject(row)
        End Function

        Public Overrides Function Save(info As CLS_Partidas_Info) As Integer
            Return New CLS_Partidas_DAL().Insert(info)
        End Function
    End Class

    Public Class CLS_Mercancias_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_Mercancias_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_Mercancias"
            End Get
        End Property
    End Class

    Public Class CLS_Permisos_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_Permisos_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_Permisos"
            End Get
        End Property
    End Class

    Public Class CLS_IdentificadoresNivelPartida_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_IdentificadoresNivelPartida_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_IdentificadoresNivelPartida"
            End Get
        End Property
    End Class

    Public Class CLS_TasasNivelPartida_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_TasasNivelPartida_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_TasasNivelPartida"
            End Get
        End Property
    End Class

    Public Class CLS_ContribucionesNivelPartida_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_ContribucionesNivelPartida_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_ContribucionesNivelPartida"
            End Get
        End Property
    End Class

    Public Class CLS_ObservacionesNivelPartida_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_ObservacionesNivelPartida_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_ObservacionesNivelPartida"
            End Get
        End Property
    End Class

    Public Class CLS_Rectificaciones_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_Rectificaciones_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_Rectificaciones"
            End Get
        End Property
    End Class

    Public Class CLS_DiferenciasContribucionesPedimento_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_DiferenciasContribucionesPedimento_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_DiferenciasContribucionesPedimento"
            End Get
        End Property

        Public Overrides Function GetEntityObject(row As DataRow) As CLS_DiferenciasContribucionesPedimento_Info
            Return New CLS_DiferenciasContribucionesPedimento_DAL().GetEntityObject(row)
        End Function

        Public Overrides Function Save(info As CLS_DiferenciasContribucionesPedimento_Info) As Integer
            Return New CLS_DiferenciasContribucionesPedimento_DAL().Insert(info)
        End Function
    End Class

    Public Class CLS_SeleccionAutomatizada_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_SeleccionAutomatizada_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_SeleccionAutomatizada"
            End Get
        End Property
    End Class

    Public Class CLS_IncidenciasReconocimientoAduanero_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_IncidenciasReconocimientoAduanero_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_IncidenciasReconocimientoAduanero"
            End Get
        End Property
    End Class

    Public Class CLS_Resumen_BAL
        Inherits CLS_DIOTBook_BAL(Of CLS_Resumen_Info)
        Public Overrides ReadOnly Property BookName As String
            Get
                Return "gAduana_Resumen"
            End Get
        End Property
    End Class

End Namespace
