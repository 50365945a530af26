Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace BusinessLayer.Interfaces
    ''' <summary>
    ''' The hub's (concentrador's) configuration: its book (ConcentradorCfg) and the configuration
    ''' CLS_ConcentradorDAO reads from it.
    ''' </summary>
    Public Class CLS_ConcentradorBAL

        ''' <summary>The configuration book: the header fields CLS_ConcentradorDAO reads and writes, and the series and destination books of its lines.</summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim Structure_ As CLS_BookStructure = DefaultBookStructure.Build(AssemblyName, CLS_ConcentradorDAO.BookName, "Configuración del concentrador", "1.0.0.0", CLS_ConcentradorDAO.BookName, {
                ("cfgc_IdConfiguracion", "Configuración", CLS_InternalBook.m_FDInteger, 10, False),
                ("cfgc_StatusRegistro", "Estatus", CLS_InternalBook.m_FDInteger, 10, False),
                ("Concentrador.idProyectoRaiz", "Proyecto raíz", CLS_InternalBook.m_FDInteger, 10, False),
                ("codeProject", "Clave de la sucursal", CLS_InternalBook.m_FDString, 50, True),
                ("Serie", "Serie", CLS_InternalBook.m_FDInteger, 10, False),
                ("cfgc_fechaProceso", "Fecha de proceso", "FECHA", 20, False)})
            For Each Field As String In {"serieSucursal", "bookDestino"}
                Structure_.Template.Fields.Add(New CLS_Template_Fields With {.FieldName = Field, .Description = Field, .Documentation = Field,
                    .FieldType = CLS_InternalBook.m_FDString, .Length = 50, .Letter = String.Empty, .SectionType = "D"c})
            Next
            Return Structure_
        End Function

        ''' <summary>The hub's configuration with its lines.</summary>
        Public Function LoadGeneralConfiguracion() As CLS_ConcentradorInfo
            Return New CLS_ConcentradorDAO().GetGeneralConfiguracion()
        End Function
    End Class
End Namespace
