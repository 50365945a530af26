Namespace Data
Partial Public Class CLS_gComprobanteDAL

    ''' <summary>
    ''' The statements, default values, marks and messages this class names through Common (the
    ''' first commit lacks them).
    ''' </summary>
    Private NotInheritable Class Common
        Private Sub New()
        End Sub
        ''' <summary>
        ''' The statements that Facturak's copy of Guardata's receipt data classes send by name, written
        ''' from the arguments each caller formats into them: {0} is always the book's table.
        ''' </summary>
        Public NotInheritable Class QueryCommands
            Private Sub New()
            End Sub

            ''' <summary>{1}: the document's number.</summary>
            Public Const GenericSelect As String = "SELECT * FROM [{0}] WHERE [Num_Doc] = {1}"
            ''' <summary>{1}: a condition.</summary>
            Public Const GenericSelectKeyword As String = "SELECT * FROM [{0}] WHERE {1}"
            ''' <summary>{1}: a column, {2}: its value.</summary>
            Public Const GenericSelect2 As String = "SELECT * FROM [{0}] WHERE [{1}] = {2}"
            ''' <summary>The lines of the document {1}.</summary>
            Public Const GenericSelectDetail As String = "SELECT * FROM [{0}] WHERE [Num_Doc] = {1}"
            Public Const PanelGridView As String = "SELECT * FROM [{0}]"
            ''' <summary>{1}: the document's number.</summary>
            Public Const GenericDelete As String = "DELETE FROM [{0}] WHERE [Num_Doc] = {1}"
            Public Const DropIndex As String = "IF EXISTS (SELECT 1 FROM sys.indexes WHERE name = 'IX_{0}') DROP INDEX [IX_{0}] ON [{0}]"
            ''' <summary>{1}: the indexed column.</summary>
            Public Const CreateNonClusteredIndex As String = "CREATE NONCLUSTERED INDEX [IX_{0}] ON [{0}] ([{1}])"
            Public Const DropIndexIncluding As String = "IF EXISTS (SELECT 1 FROM sys.indexes WHERE name = 'IX_{0}_Including') DROP INDEX [IX_{0}_Including] ON [{0}]"
            ''' <summary>{1}: the indexed column; {2} to {5}: the columns the index carries.</summary>
            Public Const CreateNonClusteredIndexIncluding As String = "CREATE NONCLUSTERED INDEX [IX_{0}_Including] ON [{0}] ([{1}]) INCLUDE ([{2}], [{3}], [{4}], [{5}])"
        End Class

        ''' <summary>Column changes of the Guardata import's tables.</summary>
        Public NotInheritable Class QueryCommandsETL
            Private Sub New()
            End Sub

            ''' <summary>{1}: the receiver's RFC column, widened to take any RFC.</summary>
            Public Const AlterForCfdR As String = "ALTER TABLE [{0}] ALTER COLUMN [{1}] NVARCHAR(50) NULL"
        End Class

        ''' <summary>The value a number takes when its column is empty.</summary>
        Public NotInheritable Class TypeDefaultValues
            Private Sub New()
            End Sub

            Public Const [Double] As Double = 0
        End Class

        ''' <summary>The marks that a statement's text holds in place of its tables.</summary>
        Public NotInheritable Class DBTokenConst
            Private Sub New()
            End Sub

            Public Const gComprobanteEnc As String = "{gComprobanteEnc}"
            Public Const gComprobanteDet As String = "{gComprobanteDet}"
            Public Const CLS_MAESTRA As String = "{CLS_MAESTRA}"
        End Class

        Public NotInheritable Class MessageText
            Private Sub New()
            End Sub

            Public Const msgTableNotFound As String = "No se encontró la tabla del libro {0}."
        End Class
    End Class

End Class
End Namespace
