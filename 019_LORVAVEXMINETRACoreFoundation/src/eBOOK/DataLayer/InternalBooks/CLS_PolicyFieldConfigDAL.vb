Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>The fields of each policy configuration (book PolicyFieldConfig).</summary>
    Public Class CLS_PolicyFieldConfigDAL
        Inherits CLS_BookDAL(Of CLS_PolicyFieldConfigInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "PolicyFieldConfig"
            End Get
        End Property

        Public Function GetFieldsConfiguration(ByVal ConfigurationId As String) As List(Of CLS_PolicyFieldConfigInfo)
            Return Records(Column("ConfigurationId") & " = @p0", Nothing, {CInt(Val(ConfigurationId))})
        End Function

        Public Function Insert(ByVal Field As CLS_PolicyFieldConfigInfo) As Integer
            Return InsertRecord(Field)
        End Function

        ''' <summary>Removes every field of the configuration.</summary>
        Public Function ClearFields(ByVal ConfigurationId As Integer) As Integer
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE {1} = @p0", Table(), Column("ConfigurationId")), ConfigurationId)
        End Function
    End Class
End Namespace
