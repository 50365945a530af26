' Exposes a business layer for the gConf_ImportVirtual book, creating one data-access object in
' the constructor and routing nearly every call to it, including the connection string. Save picks
' insert or update from the entity's Id. GetBookStructure assembles the book description and its
' template: the book info comes from this class's constants and the data object's table names, and
' the template comes from GetTemplateFieldCollection. Only GetEntityObject, Save and
' GetBookStructure add their own error wrapping. The remaining methods pass results and exceptions
' straight through.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

    Public Class CLS_gConf_ImportVirtualBAL
        ''' <summary>
        ''' Used both as the book Name and as the template Description in GetBookStructure.
        ''' </summary>
        Public Const BookName As String = "gConf_ImportVirtual"
        ''' <summary>
        ''' Created once in New, so every method on one instance shares this data object and
        ''' whatever connection string was set on it.
        ''' </summary>
        Private gConf_ImportVirtualDAL As CLS_gConf_ImportVirtualDAL
        ''' <summary>
        ''' Refleja la versión de la plantilla, para asignarlo como propiedad del book
        ''' </summary>
        Public Const TemplateVersion As String = "4.4.7.1"

        ''' <summary>
        ''' Holds no value of its own: reads and writes go directly to the data object, which exists
        ''' from construction onward.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return gConf_ImportVirtualDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                gConf_ImportVirtualDAL.ConnectionString = value
            End Set
        End Property

        Public Sub New()
            gConf_ImportVirtualDAL = New CLS_gConf_ImportVirtualDAL
        End Sub

        Public Function GetEntityObject(ByVal Id As Integer) As Facturak.Entity.CLS_gConf_ImportVirtualInfo
            ' On failure the message gets the method name as a prefix and is printed to the
            ' console. A new Exception is then thrown carrying only that text, without the
            ' original as inner exception.
            Try
                Return gConf_ImportVirtualDAL.GetEntityObject(Id)
            Catch ex As System.Exception
                Dim Msg As String
                Msg = String.Format("CLS_gConf_ImportVirtualBAL.GetEntityObject : {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New System.Exception(Msg)
            End Try
        End Function

        Public Function Save(ByVal gConf_ImportVirtualInfo As Facturak.Entity.CLS_gConf_ImportVirtualInfo) As Integer
            ' A result of 0 is never returned: a Nothing argument throws instead.
            Dim result As Integer = 0
            Try
                ' The Nothing case throws inside the Try, so the caller sees it rewrapped as
                ' "CLS_gConf_ImportVirtualBAL.Save: " followed by the original message.
                If Not gConf_ImportVirtualInfo Is Nothing Then
                    Dim gConf_ImportVirtualInfo1 = gConf_ImportVirtualInfo
                    ' Id 0 marks a new record, and the result is whatever Insert returns. Any
                    ' other Id, for example 7, runs Update and then returns 7.
                    If gConf_ImportVirtualInfo.Id = 0 Then
                        result = gConf_ImportVirtualDAL.Insert(gConf_ImportVirtualInfo)
                    Else
                        gConf_ImportVirtualDAL.Update(gConf_ImportVirtualInfo)
                        ' Read through the alias after Update, which refers to the same object as
                        ' the parameter, so any change Update makes to Id is what gets returned.
                        result = gConf_ImportVirtualInfo1.Id
                    End If
                    Return result
                Else
                    Throw New System.Exception("No recibí el parámetro correcto para guardar los datos.")
                End If
            Catch ex As System.Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualBAL.Save: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New System.Exception(Msg)
            End Try
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            ' From here on, methods forward without a Try block, so data-layer exceptions reach
            ' the caller unchanged.
            Return gConf_ImportVirtualDAL.Delete(Id)
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return gConf_ImportVirtualDAL.GetSimpleHelpTable()
        End Function
        Public Function GetBookOrigenDB(ByVal BookID_Origen As Integer, ID_Conf As Integer) As DataTable
            Return gConf_ImportVirtualDAL.GetBookOrigenDB(BookID_Origen, ID_Conf)
        End Function
        Public Function ValidarNombreExistente(ByVal ProcedureName As String) As Boolean
            Return gConf_ImportVirtualDAL.ValidarNombreExistente(ProcedureName)
        End Function
        Public Function InsertUpdategMaestra(ByVal BookID_Origen As Integer, ID_Conf As Integer, BookidDestino As Integer) As Boolean
            Return gConf_ImportVirtualDAL.InsertUpdategMaestra(BookID_Origen, ID_Conf, BookidDestino)
        End Function
        Public Function GetEntityObjectDETTable(ByVal Id As Integer) As DataTable
            Return gConf_ImportVirtualDAL.GetEntityObjectDETTable(Id)
        End Function
        ''' <summary>
        ''' Overload that builds a detail entity from an already fetched row, such as one from
        ''' GetEntityObjectDETTable.
        ''' </summary>
        Public Function GetEntityObjectDET(ByVal Row As DataRow) As Facturak.Entity.CLS_gConf_ImportVirtualDETInfo
            Return gConf_ImportVirtualDAL.GetEntityObjectDET(Row)
        End Function
        Public Function DeleteDET(ByVal Id As Integer, ByVal IdDET As Integer) As Integer
            Return gConf_ImportVirtualDAL.DeleteDET(Id, IdDET)
        End Function
        ''' <summary>
        ''' Overload that looks up a detail entity by header Id and CampoOrigen instead of by row.
        ''' </summary>
        Public Function GetEntityObjectDET(ByVal Id As Integer, ByVal CampoOrigen As String) As Facturak.Entity.CLS_gConf_ImportVirtualDETInfo
            Return gConf_ImportVirtualDAL.GetEntityObjectDET(Id, CampoOrigen)
        End Function

#Region "TEMPLATE"
        ''' <summary>
        ''' Each entry is a comma-separated record: name, description, type, length, base field,
        ''' mandatory flag, section. The record is split on commas, so a comma inside a description
        ''' would shift every later position.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim ArrayTemplate As New List(Of String)

            'Los elementos en campos de tipo texto se analizan de la siguiente manera
            ArrayTemplate.Add(String.Format("{0},{1},{2},{3},{4},{5},{6}", "Destination_Book", "book en la cual se guardara la informacion", "Texto", "100", "0", "Si", "E"))
            ArrayTemplate.Add(String.Format("{0},{1},{2},{3},{4},{5},{6}", "Book_ID_Destino", "ID del Book Destino", "Numero", "0", "0", "Si", "E"))
            ArrayTemplate.Add(String.Format("{0},{1},{2},{3},{4},{5},{6}", "Origin_Book", "Book Virtual donde se conectara", "Texto", "100", "0", "Si", "E"))
            ArrayTemplate.Add(String.Format("{0},{1},{2},{3},{4},{5},{6}", "Book_ID_Origin", "ID del Book Virtual Origen", "Numero", "0", "0", "Si", "E"))
            ArrayTemplate.Add(String.Format("{0},{1},{2},{3},{4},{5},{6}", "Procedure_Name", "Nombre del Procedimiento", "Texto", "100", "0", "Si", "E"))
            ArrayTemplate.Add(String.Format("{0},{1},{2},{3},{4},{5},{6}", "Destination_Field", "Campo destino de la importacion", "Texto", "100", "0", "Si", "D"))
            ArrayTemplate.Add(String.Format("{0},{1},{2},{3},{4},{5},{6}", "Origin_Field", "Campo origen de la importacion", "Texto", "100", "0", "Si", "D"))

            Dim cot As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            ' Both counters are increased before use. The first field gets Y 25 and TabIndex 10,
            ' the seventh gets Y 145 and TabIndex 40.
            Dim Renglon As Double = 5
            Dim DiferenciaRenglones As Double = 20
            Dim TabIndex As Double = 0
            Dim DiferenciaTabIndex As Double = 5
            For Each Elemento As String In ArrayTemplate
                Dim cot_Field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                Dim ArrayElemento() As String = Elemento.Split(","c)

                Renglon += DiferenciaRenglones
                TabIndex += DiferenciaTabIndex

                cot_Field.Coord_X = 5
                cot_Field.Coord_Y = CInt(Renglon)
                cot_Field.TabIndex = CInt(TabIndex)
                cot_Field.Hide = 0
                ' Only the exact text "Si" makes a field mandatory; anything else yields 0.
                cot_Field.isMandatory = If(ArrayElemento(5) = "Si", 1, 0)
                cot_Field.FieldName = ArrayElemento(0)
                cot_Field.Description = ArrayElemento(1)
                ' A type not listed here leaves FieldType unassigned. "Numero" also clears Letter.
                Select Case ArrayElemento(2)
                    Case "Texto" : cot_Field.FieldType = "TEXTO"
                    Case "Clave" : cot_Field.FieldType = "CLAVE"
                    Case "Numero" : cot_Field.FieldType = "NUMERO" : cot_Field.Letter = ""
                    Case "Fecha" : cot_Field.FieldType = "FECHA"
                    Case "Archivo" : cot_Field.FieldType = "ARCHIVO"
                    Case "SINO" : cot_Field.FieldType = "SINO"
                End Select
                ' A length or base field of "0" leaves that property unassigned rather than
                ' setting it to zero.
                If ArrayElemento(3) <> "0" Then cot_Field.Length = CInt(ArrayElemento(3))
                If ArrayElemento(4) <> "0" Then cot_Field.BaseField = CInt(ArrayElemento(4))
                ' Width is at least 112. Length 100 gives 112, and a Numero field with length 0
                ' also gets 112.
                cot_Field.Width = If(CInt(ArrayElemento(3)) > 112, CInt(ArrayElemento(3)), 112)
                cot_Field.Read_Only = 0
                cot_Field.DefaultValue = ""
                ' The first five entries go to section E and the last two to D. Any other letter
                ' would leave SectionType and ActualizaChecka unassigned.
                If ArrayElemento(6) = "E" Then
                    cot_Field.SectionType = "E"c

                    cot_Field.ActualizaChecka = True

                ElseIf ArrayElemento(6) = "D" Then
                    cot_Field.SectionType = "D"c

                    cot_Field.ActualizaChecka = True


                End If

                cot.Add(cot_Field)
            Next

            Return cot
        End Function

        ''' <summary>
        ''' Unlike the data methods, failures here keep the original exception as the inner
        ''' exception and are not printed to the console.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim cot_BookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing
            Try
                '' DATOS PARA EL book
                Dim gConf_ImportVirtualBook As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With gConf_ImportVirtualBook
                    .Description = "Book para configurar importacion desde Bookvirtual de Oracle o SQL Server"
                    ' Table names come from the data object, so the book always points at the
                    ' tables that object uses.
                    .HeaderTableName = gConf_ImportVirtualDAL.HeaderTableName
                    .DetailTableName = gConf_ImportVirtualDAL.DetailTableName
                    .Name = BookName
                    .IsForModule = True
                    .ModuleName = AssemblyName
                End With

                ''PLANTILLA PARA EL BOOK 
                ''********************
                Dim gConff_ImportVirtualTemplate As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template
                With gConff_ImportVirtualTemplate
                    .Description = BookName
                    ' The field collection is rebuilt on every call, so each structure gets its
                    ' own fields.
                    .Fields = GetTemplateFieldCollection()
                    ' Copied from the TemplateVersion constant, so that constant is the single
                    ' place to raise the template version.
                    .Version = TemplateVersion

                End With

                ''ESTRUCTURA DEL BOOK, INCLUYENDO AL MISMO BOOK Y SU TEMPLATE
                ''***************
                cot_BookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName,
                                                                                             gConf_ImportVirtualBook,
                                                                                             "Book para el registro de la clase gConf_ImportVirtual",
                                                                                             gConff_ImportVirtualTemplate)
            Catch ex As System.Exception
                Dim Msg As String
                Msg = String.Format("CLS_gConf_ImportVirtualBAL.GetBookStructure : {0}", ex.Message)
                Throw New System.Exception(Msg, ex)
            End Try
            ' Reached only when construction succeeded, because every failure above throws.
            Return cot_BookStructure
        End Function
#End Region 'TEMPLATE
    End Class

End Namespace
