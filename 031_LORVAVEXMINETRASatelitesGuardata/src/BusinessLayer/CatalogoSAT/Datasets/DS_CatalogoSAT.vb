Imports System.Text
Imports Microsoft.VisualBasic.FileIO

Namespace BusinessLayer.CatalogoSAT.Datasets
    ''' <summary>
    ''' The SAT catalogues as read from their files: one table per catalogue, its columns named by the file's
    ''' first line (comma-separated, UTF-8, fields in quotes where they hold commas).
    ''' </summary>
    Public Class DS_CatalogoSAT
        Inherits DataSet

        ''' <summary>Reads the catalogue's file into a new table of that name and returns it.</summary>
        Public Function LoadCatalogo(ByVal TableName As String, ByVal FileName As String) As DataTable
            Dim Table As DataTable = Tables.Add(TableName)
            Using Parser As New TextFieldParser(FileName, Encoding.UTF8) With {.TextFieldType = FieldType.Delimited, .HasFieldsEnclosedInQuotes = True}
                Parser.SetDelimiters(",")
                For Each Name As String In Parser.ReadFields()
                    Table.Columns.Add(Name)
                Next
                While Not Parser.EndOfData
                    Table.Rows.Add(Parser.ReadFields())
                End While
            End Using
            Return Table
        End Function
    End Class
End Namespace
