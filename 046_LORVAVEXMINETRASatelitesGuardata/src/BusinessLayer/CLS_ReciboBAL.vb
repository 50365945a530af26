' Builds the book structure for the gRecibos book: a CLS_BookInfo with its name and description
' and a CLS_Template with the field list and version, both wrapped in a CLS_BookStructure for the
' given assembly.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer

    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Version stamped on the template that GetBookStructure builds.
        ''' </summary>
        Public Const m_Version As String = "4.1.5.8"
        Public Const m_BookName As String = "gRecibos"

#Region "BookInfo"

        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim book As CLS_BookStructure = Nothing
            Try

                Dim bookInfo As New CLS_BookInfo

                With bookInfo
                    .Description = "Recibos Importados"
                    .IsForModule = True
                    .Name = m_BookName
                End With

                Dim template As New CLS_Template
                With template
                    .Description = m_BookName
                    .Fields = GetTemplateFieldCollection()
                    .Version = m_Version
                End With

                book = New CLS_BookStructure(AssemblyName, bookInfo, "Recibos emitidos", template)

            Catch ex As Exception
                ' Any failure is rethrown with the method name in front, and the original is kept
                ' as the inner exception.
                Dim message As String = $"GetBookStructure: {ex.Message}"
                Throw New Exception(message, ex)
            End Try

            Return book

        End Function

#End Region

    End Class

End Namespace
