' Builds the book structure that registers imported receipts. A book info record and a template
' that share one name are wrapped in a CLS_BookStructure for the given assembly.
Imports LORVAVEX.MINETRA.Common.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.ImportCore.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessRules

Public Partial Class CLS_ReciboBAL

    Public Const m_Version As String = "4.1.5.8"
    ''' <summary>
    ''' Serves as both the book's Name and the template's Description, so the two always match.
    ''' </summary>
    Public Const m_BookName As String = "gRecibos"

    Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Dim l_BookStructure As CLS_BookStructure = Nothing

        Try
            Dim l_BookInfo As New CLS_BookInfo
            l_BookInfo.Description = "Recibos Importados"
            l_BookInfo.IsForModule = True
            l_BookInfo.Name = m_BookName

            Dim l_Template As New CLS_Template
            l_Template.Description = m_BookName
            l_Template.Fields = GetTemplateFieldCollection()
            l_Template.Version = m_Version

            l_BookStructure = New CLS_BookStructure(AssemblyName, l_BookInfo, "Recibos emitidos", l_Template)
        Catch ex As Exception
            ' Failures carry a GetBookStructure prefix and keep the original exception as inner,
            ' so the method either returns a structure or throws.
            Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)
        End Try

        Return l_BookStructure
    End Function

End Class
