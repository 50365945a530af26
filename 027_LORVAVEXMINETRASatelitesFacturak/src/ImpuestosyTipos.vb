' Defines a book with two text fields, Impuesto and Tipo, seeds it with four IVA rows and
' registers a help lookup over it. GetBookStructure builds the book info and the default template
' from GetTemplateFieldCollection. FillHelpBook inserts the seed rows only while the header table
' is empty, so repeated calls add nothing. GetorCreateHelp returns the Id of an existing help
' entry, or saves a new one bound to the book's header table. It does this only after GetBook
' finds the book under m_BookName with a positive Id.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.FieldValue
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports System.Collections.Generic

Public Class ImpuestosyTipos
    ''' <summary>
    ''' Copied into the default template's Version.
    ''' </summary>
    Private Version As String = "3.0"
    ''' <summary>
    ''' This single value serves as the book's name, its description, the template description and
    ''' the dataset name. Changing it before the calls changes all of them together.
    ''' </summary>
    Public m_BookName As String = "ImpuestosyTipos"
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection

        Dim _Tempalte_Field_Collection As New CLS_Template_Field_Collection
        ' Each field below gets its own new instance before it is filled and added.
        Dim ctField As New CLS_Template_Fields
        Try
            ctField = New CLS_Template_Fields
            ' Coord_Y values of 25 and 45 stack the fields vertically, and TabIndex 1 then 2 sets
            ' their order. Only Impuesto is mandatory.
            ctField.Coord_X = 5
            ctField.Coord_Y = 25
            ctField.Description = "Impuesto"
            ctField.Documentation = "Impuesto"
            ctField.FieldName = "Impuesto"
            ctField.FieldType = "System.String"
            ctField.Hide = False
            ctField.Length = 100
            ctField.isMandatory = True
            ctField.Letter = String.Empty
            ctField.Read_Only = False
            ctField.SectionType = "E"c
            ctField.TabIndex = 1
            ctField.Width = 112
            _Tempalte_Field_Collection.Add(ctField)

            ctField = New CLS_Template_Fields
            ctField.Coord_X = 5
            ctField.Coord_Y = 45
            ctField.Description = "Tipo"
            ctField.Documentation = "Tipo"
            ctField.FieldName = "Tipo"
            ctField.FieldType = "System.String"
            ctField.Hide = False
            ctField.Length = 100
            ctField.isMandatory = False
            ctField.Letter = String.Empty
            ctField.Read_Only = False
            ctField.SectionType = "E"c
            ctField.TabIndex = 2
            ctField.Width = 112
            _Tempalte_Field_Collection.Add(ctField)

            Return _Tempalte_Field_Collection
        Catch ex As Exception
            ' Callers get a plain Exception that carries only the message text.
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Contiene la definición del Libro de Impuestos y Tipos
    ''' </summary>   
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim _BookStructure As CLS_BookStructure = Nothing
        Try
            Dim _BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            _BookInfo.Description = m_BookName
            _BookInfo.IsForModule = True
            _BookInfo.Name = m_BookName

            Dim _DefaultTemplate As New CLS_Template
            _DefaultTemplate.Description = m_BookName
            _DefaultTemplate.Fields = GetTemplateFieldCollection()
            _DefaultTemplate.Version = Version
            _BookStructure = New CLS_BookStructure(AssemblyName, _BookInfo, m_BookName, _DefaultTemplate)
        Catch ex As Exception
            ' Adds a Spanish prefix to the message and keeps the original exception as
            ' InnerException.
            Throw New Exception(String.Format("No se pudo cargar la estructura del Libro. Detalle:{0}", ex.Message), ex)
        End Try
        Return _BookStructure
    End Function

    Public Function FillHelpBook() As Boolean
        Dim _BookDS As New CLS_BookDataset(m_BookName)
        If _BookDS IsNot Nothing Then
            If _BookDS.HeaderTable IsNot Nothing Then
                ' Seeding only an empty table is what keeps the four rows from being added again.
                If _BookDS.HeaderTable.Rows.Count = 0 Then
                    ' Each entry is "tax;rate". For example, "IVA;16%" splits into Impuesto =
                    ' "IVA" and Tipo = "16%". These column names must match the template's
                    ' FieldName values.
                    Dim Valores As String() = {
                        "IVA;16%",
                        "IVA;11%",
                        "IVA;8%",
                        "IVA;0%"
                    }
                    For Each valor As String In Valores
                        Dim newRow = _BookDS.HeaderTable.NewRow()
                        Dim val As String() = valor.Split(";"c)
                        newRow("Impuesto") = val(0)
                        newRow("Tipo") = val(1)
                        _BookDS.HeaderTable.Rows.Add(newRow)
                    Next
                    ' Saves the added rows. Nothing is saved when the table already had rows.
                    _BookDS.Update()
                End If
                ' Returns True whenever the header table exists, whether or not rows were
                ' inserted. It returns False only when HeaderTable is Nothing.
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Función para que en caso de no existir, cree la ayuda para
    ''' el usuario y el libro lo pueda identificar y realice el llenado
    ''' </summary>
    Public Function GetorCreateHelp() As Integer
        Dim _BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
        Dim idApu As Integer
        Try
            _BookInfo = New CLS_Book().GetBook(m_BookName)
            If _BookInfo IsNot Nothing Then
                If _BookInfo.Id > 0 Then
                    Dim _CLS_HELP As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
                    Dim _ucolIntTabEstInfo As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                    _ucolIntTabEstInfo.Description = "Impuestos"
                    ' The search sets only Description, as "Impuestos". The Id of the first match
                    ' is returned.
                    Dim _lsolIntTabEstInfo As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = _CLS_HELP.FindBy(_ucolIntTabEstInfo)
                    If _lsolIntTabEstInfo IsNot Nothing Then
                        If _lsolIntTabEstInfo.Count > 0 Then
                            idApu = _lsolIntTabEstInfo(0).Id
                            Return idApu
                        End If
                    End If
                    '--Crear el apoyo      
                    _ucolIntTabEstInfo.Field1 = "Impuesto"
                    _ucolIntTabEstInfo.Field2 = "Tipo"
                    _ucolIntTabEstInfo.Code = "tipos_" + _BookInfo.Id.ToString
                    _ucolIntTabEstInfo.Header1 = "Impuesto"
                    _ucolIntTabEstInfo.Header2 = "Tipo"
                    _ucolIntTabEstInfo.TableName = _BookInfo.HeaderTableName
                    idApu = _CLS_HELP.Save(_ucolIntTabEstInfo)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

        ' Gives 0 when the book is not found or its Id is not positive, because idApu is never
        ' assigned in that case. Otherwise it gives the Id that was found or saved.
        Return idApu
    End Function

End Class
