Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' The signatures of documents (book iFirmaDelDocumento): who signed which document, in which
    ''' signing cycle and group, and whether the signature was cancelled or sent back.
    ''' </summary>
    Public Class CLS_FirmaDelDocumentoDAL
        Inherits CLS_BookDAL(Of CLS_FirmaDelDocumentoInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_FirmaDelDocumentoBAL.m_BookName
            End Get
        End Property

        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_FirmaDelDocumentoInfo
            Return FromRow(Row)
        End Function

        ''' <summary>Every signature, as a table.</summary>
        Public Function GetEntityObject() As DataTable
            Return Rows(Nothing)
        End Function

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_FirmaDelDocumentoInfo
            Return GetById(Id)
        End Function

        Public Function Insert(ByVal FirmaDelDocumentoInfo As CLS_FirmaDelDocumentoInfo) As Integer
            Return InsertRecord(FirmaDelDocumentoInfo)
        End Function

        Public Function Update(ByVal FirmaDelDocumentoInfo As CLS_FirmaDelDocumentoInfo) As Integer
            Return UpdateRecord(FirmaDelDocumentoInfo)
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Return DeleteRecord(Id)
        End Function

        Private Function Rows(ByVal Condition As String, ByVal ParamArray Values As Object()) As DataTable
            Dim Sql As String = String.Format("SELECT * FROM [{0}] WHERE COALESCE([{1}], 0) = 0", Table(), Functions.StatusField)
            If Condition IsNot Nothing Then Sql &= " AND " & Condition
            Return GetTable(ConnectionString, Sql & String.Format(" ORDER BY [{0}]", Functions.DocumentNumberField), Values)
        End Function

        ''' <summary>The signatures given by one signing group.</summary>
        Public Function GetEntityObjectByGrupo(ByVal Code As Integer) As DataTable
            Return Rows(Column("GrupoFirmante") & " = @p0", Code)
        End Function

        Public Function getEntityObjectByCicloDocumentoDataTable(ByVal CicloId As Integer, ByVal DocId As Integer) As DataTable
            Return Rows(String.Format("{0} = @p0 AND {1} = @p1", Column("Ciclo"), Column("DocId")), CicloId, DocId)
        End Function

        Public Function getEntityObjectsbyCicloGrupo(ByVal CicloId As Integer, ByVal GrupoId As Integer) As DataTable
            Return Rows(String.Format("{0} = @p0 AND {1} = @p1", Column("Ciclo"), Column("GrupoFirmante")), CicloId, GrupoId)
        End Function

        Public Function getEntityObjectByIdDoc(ByVal CicloId As Integer, ByVal IdDoc As Integer, ByVal Cancelado As Integer) As DataTable
            Return Rows(String.Format("{0} = @p0 AND {1} = @p1 AND COALESCE({2}, 0) = @p2", Column("Ciclo"), Column("DocId"), Column("Cancelada")), CicloId, IdDoc, Cancelado)
        End Function

        ''' <summary>The cancelled signature of the document at this place of the cycle, when there is one.</summary>
        Public Function getEntityObjectByCicloDocumentoCancelar(ByVal CicloId As Integer, ByVal DocId As Integer, ByVal GrupoOrden As Integer) As CLS_FirmaDelDocumentoInfo
            Return Record(String.Format("{0} = @p0 AND {1} = @p1 AND {2} = @p2 AND COALESCE({3}, 0) <> 0", Column("Ciclo"), Column("DocId"), Column("GrupoOrden"), Column("Cancelada")), CicloId, DocId, GrupoOrden)
        End Function

        Private Shared Function TriggerName(ByVal Trigger As Integer) As String
            Return If(Trigger = 0, "trg_SerialDeIniciales_BIU", "trg_SerialDeIniciales_D")
        End Function

        ''' <summary>Whether the trigger of the signatures is registered in the triggers book.</summary>
        Public Function ExistsDefaultTrigger_Config(ByVal Trigger As Integer) As Boolean
            Return New CLS_TriggersSQL_DAL With {.ConnectionString = ConnectionString}.GetByName(TriggerName(Trigger)) IsNot Nothing
        End Function

        ''' <summary>Whether the trigger exists on the signatures' table.</summary>
        Public Function ExistsBookTrigger(ByVal Trigger As Integer) As Boolean
            Return Convert.ToInt32(GetValue(ConnectionString, "SELECT COUNT(*) FROM sysobjects WHERE name = @p0 AND xtype = 'TR'", TriggerName(Trigger))) > 0
        End Function

        ''' <summary>The script of the trigger as the database holds it.</summary>
        Public Function getTriggerData(ByVal TriggerName As String) As String
            Return Convert.ToString(GetValue(ConnectionString, "SELECT OBJECT_DEFINITION(OBJECT_ID(@p0))", TriggerName))
        End Function
    End Class
End Namespace
