Imports System.Data.SqlClient
Imports LORVAVEX.LorvavexCOMDetail
Imports LORVAVEX.LorvavexReportsMasterDetail

Namespace DataLayer
    ''' <summary>
    ''' Holds only names: the workbook prefix and the template table's columns.
    ''' </summary>
    Public Class CLS_RequestTemplateDAO

#Region "Tablas de Header"

#Region "Constantes de las Key Sections"
        ' Constantes del nombre que debe de tener el libro (archivo) de excel para que pueda ser utilizado por
        ' esta libreria
        Public Const m_BookNamePrefix As String = "eFact_RequestTemplates"

#End Region

#Region "Mapeo de los campos de las distintas tablas"

        ''' <summary>
        ''' Field names of the  table
        ''' </summary>
        ''' <remarks></remarks>
        Public Class FieldNames
            Public Const idRequest As String = "idRequest"
            Public Const status As String = "status"
            Public Const name As String = "name"
            ''' <summary>
            ''' Type is a keyword, hence the brackets; the column string is still plain "type".
            ''' </summary>
            Public Const [type] As String = "type"
            Public Const idOperation As String = "idOperation"
        End Class

#End Region

#End Region

    End Class
End Namespace
