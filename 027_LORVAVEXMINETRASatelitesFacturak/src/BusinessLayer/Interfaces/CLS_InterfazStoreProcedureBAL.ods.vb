' Defines the "InterfazStoreProcCfg" configuration book and gives access to its document id.
' GetBookStructure fills in the book's general information and takes its template fields from
' GetFieldCollectionStructure. It then wraps both into a CLS_BookStructure for the given assembly.
' GetDocumentId is an instance method, while the two builders are Shared and need no object.
Imports CO = LORVAVEX.MINETRA.CoreFoundation
Imports CO_ENT = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA
Imports vb = Microsoft.VisualBasic
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Namespace BusinessLayer.Interfaces
Public Class CLS_InterfazStoreProcedureBAL
    ''' <summary>
    ''' Used as the book's Name and as its template Description, so the book and its template share
    ''' one identifier.
    ''' </summary>
    Public Const BookName As String = "InterfazStoreProcCfg"

    ''' <summary>
    ''' Returns exactly one field, "Ruta": a mandatory text field ("C") of length 250 whose default
    ''' value is the name "CA_ADDFACT_INTERFAZ".
    ''' </summary>
    Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try

            Dim objDatos As New CLS_Template_Field_Collection
            Dim objTemplateField As New CLS_Template_Fields
            objTemplateField = New CLS_Template_Fields


            objTemplateField.Coord_X = 5
            objTemplateField.Coord_Y = 5
            objTemplateField.DefaultValue = "CA_ADDFACT_INTERFAZ"
            objTemplateField.Description = "Descripció del Ruta"
            objTemplateField.Documentation = "Ruta del aplicativo"
            objTemplateField.FieldName = "Ruta"
            objTemplateField.FieldType = "C"
            objTemplateField.isMandatory = True
            objTemplateField.Length = 250
            objTemplateField.Letter = String.Empty
            objTemplateField.Read_Only = False
            objTemplateField.SectionType = "E"
            objTemplateField.TabIndex = 30
            objTemplateField.Width = 300
            objDatos.Add(objTemplateField)





            Return objDatos
        Catch ex As Exception
            ' The new exception carries only this formatted text. If it is raised while
            ' GetBookStructure is running, that method's Catch wraps it again, so the prefix
            ' appears twice.
            Dim errorMessage As String = "Ocurrió un error al consolidar el objeto Libro [InterfazStoreProcCfg].  Mensaje: {0}"
            errorMessage = String.Format(errorMessage, ex.Message)
            System.Console.WriteLine(errorMessage)
            Throw New Exception(errorMessage)
        End Try
    End Function
    ''' <summary>
    ''' The folio counters start at 1, the last user is the global user's login, and the status is
    ''' Active; these same settings are used by the other book builder below.
    ''' </summary>
    Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try

            'Declaración del Libro
            Dim _Programa As String
            Dim eC_BookInfo As New CO_ENT.CLS_BookInfo
            Dim elTemplate As New CLS_Template


            _Programa = "Contabilidad"

            'Cargar información general del Libro
            eC_BookInfo.ActualFolio = 1
            eC_BookInfo.InitialFolio = 1
            ' This needs a logged-in global user; without one the read fails and the Catch block
            ' reports the error.
            eC_BookInfo.LastUser = [GLOBAL].gUsuario.Login
            eC_BookInfo.Name = BookName
            eC_BookInfo.Description = "Parametros para la interfaz de importacion y solicitud de información financiera de Distribuidora Norte | Facturak"
            eC_BookInfo.Status = CO_ENT.CLS_BookInfo.eStatus.Active

            'Fields del template del sistema
            elTemplate.Description = BookName
            elTemplate.Fields = GetFieldCollectionStructure()

            'Obtener un Objeto Libro con su estructura
            Return New CLS_BookStructure(AssemblyName, eC_BookInfo, _Programa, elTemplate)

        Catch ex As Exception
            Dim errorMessage As String = "Ocurrió un error al consolidar el objeto Libro [InterfazStoreProcCfg].  Mensaje: {0}"
            errorMessage = String.Format(errorMessage, ex.Message)
            Console.WriteLine(errorMessage)
            Throw New Exception(errorMessage)
        End Try
    End Function


    ''' <summary>
    ''' Creates a fresh DAO on every call and returns that DAO's GetDocumentId unchanged.
    ''' </summary>
    Function GetDocumentId() As Integer

        Dim objData As New CLS_InterfazStoreProcedureDAO
        Return objData.GetDocumentId
    End Function

End Class
End Namespace
