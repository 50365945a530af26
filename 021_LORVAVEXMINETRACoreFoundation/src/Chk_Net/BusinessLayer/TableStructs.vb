' The table definitions each database of a project is verified against: the tables its creation
' script (database/*.sql, built into the assembly) creates.

Namespace eBook
    Public NotInheritable Class CLS_EBOOKSTRUCT
        Private Sub New()
        End Sub

        Public Shared Function getTableStruct() As DataSet
            Return CHK_NET.DataLayer.ModGlobal.TableStruct("ebook.sql")
        End Function
    End Class
End Namespace

Namespace ABCP
    Public NotInheritable Class CLS_ABCPSTRUCT
        Private Sub New()
        End Sub

        Public Shared Function getTableStruct() As DataSet
            Return CHK_NET.DataLayer.ModGlobal.TableStruct("pass.sql")
        End Function
    End Class
End Namespace

Namespace Estuder
    Public NotInheritable Class CLS_TableStruct
        Private Sub New()
        End Sub

        Public Shared Function getTableStruct() As DataSet
            Return CHK_NET.DataLayer.ModGlobal.TableStruct("estuder.sql")
        End Function
    End Class
End Namespace
