' Keeps template fields in an ordered list and offers lookups and filters over them: by name, by
' name and section, by page, email fields, base fields and mandatory fields. Shared loaders query
' three data-layer sources for a template: base fields (CLS_DOC_GRL01), collection fields
' (CLS_DOC_CVE02 searched with CLS_TemplateFieldInfo) and numeric fields (CLS_Doc_Num03). The
' public loaders only build the search criteria, and a private overload runs the three queries in
' that fixed order and merges the rows into one collection. One loader family builds each field
' through CLS_Template_Fields constructors and drops repeated names; the SimpleHelp family copies
' properties by hand and keeps every row. Most methods write errors to the console and then
' rethrow, usually as a new Exception that carries only the original message. Many of them return
' Nothing rather than an empty collection when there is nothing to work on.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer

Public Class CLS_Template_Field_Collection
    Implements ICollection

#Region "CLASS MEMBERS"

    ''' <summary>
    ''' Backing store for every member. It is an untyped ArrayList, so it can also hold Nothing
    ''' entries added through Add. Some methods skip such entries, but GetField and GetPageFields
    ''' read each entry's properties without checking for Nothing.
    ''' </summary>
    Private _FieldsAL As New ArrayList

#End Region

#Region "PROPERTIES"

    ''' <summary>
    ''' Reads and writes go straight to the ArrayList, so an index outside 0 to Count-1 raises the
    ''' ArrayList's ArgumentOutOfRangeException. The getter depends on an implicit conversion from
    ''' Object to CLS_Template_Fields.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As CLS_Template_Fields
        Get
            Return _FieldsAL(index)
        End Get
        Set(ByVal value As CLS_Template_Fields)
            _FieldsAL(index) = value
        End Set
    End Property

    ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return _FieldsAL.Count
        End Get
    End Property

    ''' <summary>
    ''' The getter assigns nothing, so it always returns False, the default for Boolean.
    ''' </summary>
    ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
        End Get
    End Property

    ''' <summary>
    ''' The collection itself serves as the lock object for callers that synchronize through
    ''' ICollection.
    ''' </summary>
    ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property

#End Region

#Region "PUBLIC METHODS"

    Sub Add(ByVal Field As CLS_Template_Fields)
        _FieldsAL.Add(Field)
    End Sub

    ''' <summary>
    ''' ArrayList.Remove removes only the first element that equals the argument and does nothing
    ''' when there is no match.
    ''' </summary>
    Sub Remove(ByVal Field As CLS_Template_Fields)
        _FieldsAL.Remove(Field)
    End Sub

    Sub RemoveAt(ByVal index As Integer)
        _FieldsAL.RemoveAt(index)
    End Sub

    Sub Clear()
        _FieldsAL.Clear()
    End Sub

    ''' <summary>
    ''' Returns -1 when the field is not present, following ArrayList.IndexOf.
    ''' </summary>
    Function IndexOf(ByVal Field As CLS_Template_Fields) As Integer
        Return _FieldsAL.IndexOf(Field)
    End Function

    ''' <summary>
    ''' Copies elements one by one, starting at the given index of the target array and including
    ''' any Nothing entries. A target that is too short makes SetValue throw partway through, and
    ''' the elements already written stay in the array.
    ''' </summary>
    Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo

        Dim objectArr As Object
        For Each obj As Object In _FieldsAL
            objectArr = obj
            array.SetValue(objectArr, index)
            index += 1
        Next
    End Sub

    ''' <summary>
    ''' Hands out the ArrayList's own enumerator. Changing the collection during a For Each over it
    ''' makes that enumerator throw.
    ''' </summary>
    Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _FieldsAL.GetEnumerator()
    End Function

    ''' <summary>
    ''' Matches names after trimming and upper-casing both sides, so " folio " and "FOLIO" are
    ''' equal. The search stops at the first match. When nothing matches, control reaches End
    ''' Function, which returns False. A FieldName argument of Nothing fails on Trim, and that error
    ''' is logged and rethrown. The private loader relies on this method to drop repeated names.
    ''' </summary>
    Function Contains(ByVal FieldName As String) As Boolean

        Try
            If _FieldsAL IsNot Nothing AndAlso _FieldsAL.Count > 0 Then

                For Each field As CLS_Template_Fields In _FieldsAL
                    If field IsNot Nothing Then
                        If field.FieldName.Trim.ToUpper = FieldName.Trim.ToUpper Then
                            Return True
                        End If
                    End If
                Next

            End If
        Catch ex As Exception
            Console.WriteLine("Error al verificar si existe el campo :" + ex.Message)
            Throw ex
        End Try

    End Function

#Region "Miscelaneus"

    ''' <summary>
    ''' Returns Nothing when this collection is empty. Otherwise it returns a new collection, which
    ''' is empty if no entry is flagged IsEmail. The same field objects are shared with this
    ''' collection, not copied.
    ''' </summary>
    Public Function GetEmailFields() As CLS_Template_Field_Collection

        Dim Field As CLS_Template_Fields = Nothing
        Dim Fields As CLS_Template_Field_Collection = Nothing
        Dim i As IEnumerator = Nothing
        Try

            If Me.Count > 0 Then
                Fields = New CLS_Template_Field_Collection


                i = Me.GetEnumerator
                While i.MoveNext

                    ' The enumerator gives back Object, and this assignment converts it to a
                    ' field. Nothing entries are skipped just below.
                    Field = i.Current
                    If Field IsNot Nothing Then
                        If Field.IsEmail Then
                            Fields.Add(Field)
                        End If
                    End If

                End While


            End If
            Return Fields

        Catch ex As Exception
            Console.WriteLine("Error al obtener los campos de la plantilla: " & ex.Message)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds a plain ArrayList holding the result of GetField() for each non-Nothing entry. When
    ''' Count is 0 no value is returned, so the caller gets Nothing.
    ''' </summary>
    Friend Function GetArrayList() As ArrayList

        Try

            Dim al As ArrayList = Nothing
            If Me.Count > 0 Then
                al = New ArrayList
                For Each f As CLS_Template_Fields In Me
                    If f IsNot Nothing Then
                        al.Add(f.GetField)
                    End If
                Next
                Return al
            End If


        Catch ex As Exception
            Dim msg As String = "Error al obtener los campos :" & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Returns the first field whose trimmed, upper-cased name matches and whose SectionType equals
    ''' the given Char exactly, or Nothing when none does. Section letters are compared with case
    ''' taken into account, while names are not.
    ''' </summary>
    Public Function GetField(ByVal FieldName As String, ByVal SectionType As Char) As CLS_Template_Fields

        Try
            Dim _field As CLS_Template_Fields = Nothing

            If Me.Count > 0 Then

                For Each F As CLS_Template_Fields In _FieldsAL

                    If F.FieldName.Trim.ToUpper = FieldName.Trim.ToUpper AndAlso F.SectionType = SectionType Then
                        _field = F
                        Exit For
                    End If

                Next

            End If

            Return _field
        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener el campo de la plantilla. {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Returns Nothing for an empty collection. Otherwise it returns a new collection holding the
    ''' fields whose PageIndex equals the argument, in their stored order, and that collection can
    ''' be empty.
    ''' </summary>
    Public Function GetPageFields(ByVal PageIndex As Integer) As CLS_Template_Field_Collection

        Try

            Dim Fields As CLS_Template_Field_Collection = Nothing

            If _FieldsAL IsNot Nothing AndAlso _FieldsAL.Count > 0 Then
                Fields = New CLS_Template_Field_Collection

                For Each f As CLS_Template_Fields In _FieldsAL
                    If f.PageIndex = PageIndex Then
                        Fields.Add(f)
                    End If
                Next

            End If

            Return Fields

        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener los campos de la plantilla. {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function

#End Region

#End Region

#Region "OPERATOR OVERLOADING"

    ''' <summary>
    ''' Merges two collections into a new one, first's entries before second's, and leaves out
    ''' Nothing entries. When one side is Nothing or empty, the other side's instance is returned as
    ''' it is, not copied. For example, a + emptyB returns a itself, so a later Add on the result
    ''' also changes a. When both sides are Nothing, the result is Nothing. An exception is logged
    ''' and turns into a Nothing result rather than being rethrown.
    ''' </summary>
    Public Shared Operator +(ByVal Fields1 As CLS_Template_Field_Collection, ByVal Fields2 As CLS_Template_Field_Collection) As CLS_Template_Field_Collection

        Try

            Dim Fields As New CLS_Template_Field_Collection

            If Fields1 Is Nothing OrElse Fields1.Count <= 0 Then Return Fields2
            If Fields2 Is Nothing OrElse Fields2.Count <= 0 Then Return Fields1

            For Each field As CLS_Template_Fields In Fields1
                If field IsNot Nothing Then
                    Fields.Add(field)
                End If
            Next
            For Each field As CLS_Template_Fields In Fields2
                If field IsNot Nothing Then
                    Fields.Add(field)
                End If
            Next

            Return Fields

        Catch ex As Exception
            Console.WriteLine("Error al fusionar las colecciones: " & ex.Message)
            Return Nothing
        End Try

    End Operator

#End Region

#Region "SHARED FUNCTIONS"

    ''' <summary>
    ''' Recupera todos los capos de la plantilla indicada
    ''' </summary>
    ''' <param name="TemplateId"></param>
    ''' <returns></returns>
    Public Shared Function getTemplateFields(ByVal TemplateId As Integer) As CLS_Template_Field_Collection

        Try
            ' Only the template id is set on each criteria object, so all sections are loaded. No
            ' ConnectionString is assigned here, unlike in getTemplateFieldsFrom.
            Dim BaseFieldToFind As New CLS_DOC_GRL01
            BaseFieldToFind.Cve_Doc = TemplateId

            Dim CollecFieldToFind As New CLS_TemplateFieldInfo
            CollecFieldToFind.TemplateId = TemplateId

            Dim NumFieldToFind As New CLS_Doc_Num03
            NumFieldToFind.Cve_Doc = TemplateId

            Return getTemplateFields(BaseFieldToFind, CollecFieldToFind, NumFieldToFind)


        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener los campos de la plantilla:{0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>All the fields of the template, read from the book database of the connection string.</summary>
    Public Shared Function getTemplateFieldsFrom(ByVal TemplateId As Integer, ByVal ConnectionString As String) As CLS_Template_Field_Collection
        ' Sets the connection string on the base and numeric criteria. The private overload then
        ' passes the base criteria's ConnectionString to the CLS_DOC_CVE02 query, so all three
        ' sources read the same database.
        Return getTemplateFields(New CLS_DOC_GRL01 With {.Cve_Doc = TemplateId, .ConnectionString = ConnectionString},
                                 New CLS_TemplateFieldInfo With {.TemplateId = TemplateId},
                                 New CLS_Doc_Num03 With {.Cve_Doc = TemplateId, .ConnectionString = ConnectionString})
    End Function

    ''' <summary>
    ''' Recupera todos los campos que coincidan con el tipo de sección de la plantilla indicada.
    ''' </summary>
    ''' <param name="TemplateId"></param>
    ''' <param name="TipoSec"></param>
    ''' <returns></returns>
    Public Shared Function getTemplateFields(ByVal TemplateId As Integer, ByVal TipoSec As String) As CLS_Template_Field_Collection

        Try

            Dim BaseFieldToFind As New CLS_DOC_GRL01
            BaseFieldToFind.Cve_Doc = TemplateId
            ' CChar keeps only the first character of TipoSec. The same section Char then narrows
            ' all three queries.
            BaseFieldToFind.Tipo_Sec = CChar(TipoSec)

            Dim CollecFieldToFind As New CLS_TemplateFieldInfo
            CollecFieldToFind.TemplateId = TemplateId
            CollecFieldToFind.SectionType = CChar(TipoSec)

            Dim NumFieldToFind As New CLS_Doc_Num03
            NumFieldToFind.Cve_Doc = TemplateId
            NumFieldToFind.Tipo_Sec = CChar(TipoSec)

            Return getTemplateFields(BaseFieldToFind, CollecFieldToFind, NumFieldToFind)

        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener los campos de la plantilla: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Devuelve todos los campos que coincidan con los parámetros indicados
    ''' </summary>
    ''' <param name="BaseFieldToFind"></param>
    ''' <param name="CollecFieldToFind"></param>
    ''' <param name="NumFieldToFind"></param>
    ''' <returns></returns>
    Private Shared Function getTemplateFields(ByVal BaseFieldToFind As CLS_DOC_GRL01, _
                                              ByVal CollecFieldToFind As CLS_TemplateFieldInfo, _
                                              ByVal NumFieldToFind As CLS_Doc_Num03) As CLS_Template_Field_Collection
        Try
            ' All three sources are queried before anything is merged. The merge order (base, then
            ' collection, then numeric) decides which source wins when a name repeats.
            Dim CampoBase As CLS_DOC_GRL01
            Dim CampoColeccion As CLS_TemplateFieldInfo
            Dim ListFields As List(Of CLS_TemplateFieldInfo)
            Dim NumField As CLS_Doc_Num03
            Dim Fields As New CLS_Template_Field_Collection

            'Busca los capos base
            Dim ListFieldsBase As CLS_DOC_GRL01() = CLS_DOC_GRL01.FindBy(BaseFieldToFind)
            'Busca los campos de coleccion
            ListFields = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_CVE02() With {.ConnectionString = BaseFieldToFind.ConnectionString}.FindBy(CollecFieldToFind)
            'Busca los campos numericos
            Dim ListNumFields As CLS_Doc_Num03() = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.FindBy(NumFieldToFind)

            'Ciclo para obtener los campos corespondientes a la tabla doc_Grl01
            If (ListFieldsBase IsNot Nothing AndAlso ListFieldsBase.Length > 0) Then
                ' Base fields are added first, so they take precedence. A name already present is
                ' skipped through Contains, which compares trimmed, case-insensitive names. For
                ' example, two base rows named "Folio" and "FOLIO " yield one field.
                For Each CampoBase In ListFieldsBase
                    'verficamos que el campo no haya sido agregado a la lista
                    If Not Fields.Contains(CampoBase.Nombre.Trim) Then Fields.Add(New CLS_Template_Fields(CampoBase))
                Next
            End If

            'Ccilo para obtener los campos de la tabla doc_cve02
            If (ListFields IsNot Nothing AndAlso ListFields.Count > 0) Then
                ' A collection field is skipped when its name already came from a base field or
                ' from an earlier collection row.
                For Each CampoColeccion In ListFields
                    'verficamos que el campo no haya sido agregado a la lista
                    If Not Fields.Contains(CampoColeccion.FieldName.Trim) Then Fields.Add(New CLS_Template_Fields(CampoColeccion))
                Next
            End If
            'Cilo para obtener los campos de la tabla doc_num03
            If ListNumFields IsNot Nothing AndAlso ListNumFields.Length > 0 Then
                ' A numeric field is added only when no base or collection field has the same
                ' name. For example, "MONTO" present in both doc_grl01 and doc_num03 is kept once,
                ' as the base field. Each Contains call scans the whole list, so the merge work
                ' grows with the square of the field count.
                For Each NumField In ListNumFields
                    'verficamos que el campo no haya sido agregado a la lista
                    If Not Fields.Contains(NumField.Nombre.Trim) Then Fields.Add(New CLS_Template_Fields(NumField))
                Next
            End If


            Return Fields

        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener los campos de la plantilla: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function


    ''' <summary>
    ''' Recupera todos los campos para la plantilla inicada. Este metodo utiliza el SimpleHelp_FindBy
    ''' </summary>
    ''' <param name="TemplateId"></param>
    ''' <returns></returns>
    Public Shared Function getTemplateFields_SimpleHelp(ByVal TemplateId As Integer) As CLS_Template_Field_Collection

        Try
            ' Builds the same template-only criteria as getTemplateFields, but the results go
            ' through the SimpleHelp_FindBy queries and the hand-written mapping.
            Dim BaseFieldToFind As New CLS_DOC_GRL01
            BaseFieldToFind.Cve_Doc = TemplateId

            Dim CollecFieldToFind As New CLS_TemplateFieldInfo
            CollecFieldToFind.TemplateId = TemplateId

            Dim NumFieldToFind As New CLS_Doc_Num03
            NumFieldToFind.Cve_Doc = TemplateId

            Return getTemplateFields_SimpleHelp(BaseFieldToFind, CollecFieldToFind, NumFieldToFind)


        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener los campos de la plantilla:{0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Recupera todos los campos que coincidan con el tipo de sección de la plantilla indicada. Este método utiliza el SimpleHelp_FindBy
    ''' </summary>
    ''' <param name="TemplateId"></param>
    ''' <param name="Section"></param>
    ''' <returns></returns>
    Public Shared Function getTemplateFields_SimpleHelp(ByVal TemplateId As Integer, ByVal Section As String) As CLS_Template_Field_Collection

        Try

            Dim BaseFieldToFind As New CLS_DOC_GRL01
            BaseFieldToFind.Cve_Doc = TemplateId
            ' As in the other section overload, only the first character of Section is used for
            ' all three criteria.
            BaseFieldToFind.Tipo_Sec = CChar(Section)

            Dim CollecFieldToFind As New CLS_TemplateFieldInfo
            CollecFieldToFind.TemplateId = TemplateId
            CollecFieldToFind.SectionType = CChar(Section)

            Dim NumFieldToFind As New CLS_Doc_Num03
            NumFieldToFind.Cve_Doc = TemplateId
            NumFieldToFind.Tipo_Sec = CChar(Section)

            Return getTemplateFields_SimpleHelp(BaseFieldToFind, CollecFieldToFind, NumFieldToFind)


        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener los campos de la plantilla:{0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Devuelve los campos que coincidan con los parámetros indicados. Este metodo utiliza el SimpleHelp_FindBy
    ''' </summary>
    ''' <param name="BaseFieldToFind"></param>
    ''' <param name="CollecFieldToFind"></param>
    ''' <param name="NumFieldToFind"></param>
    ''' <returns></returns>
    Private Shared Function getTemplateFields_SimpleHelp(ByVal BaseFieldToFind As CLS_DOC_GRL01, _
                                              ByVal CollecFieldToFind As CLS_TemplateFieldInfo, _
                                              ByVal NumFieldToFind As CLS_Doc_Num03) As CLS_Template_Field_Collection
        Try
            ' Unlike getTemplateFields, this overload never checks for repeated names. A name
            ' found in more than one source, or in more than one row, appears once for each row.
            Dim BaseCf As CLS_Template_Fields
            Dim CampoColeccion As CLS_TemplateFieldInfo
            Dim ListCoCf As List(Of CLS_TemplateFieldInfo)
            Dim NumField As CLS_Doc_Num03
            Dim Fields As New CLS_Template_Field_Collection

            'Busca los capos base
            Dim ListFieldsBase As CLS_DOC_GRL01() = CLS_DOC_GRL01.SimpleHelp_FindBy(BaseFieldToFind)

            'Busca los campos de coleccion
            ListCoCf = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_CVE02().SimpleHelp_FindBy(CollecFieldToFind)

            'Busca los campos numericos
            Dim ListNumFields As CLS_Doc_Num03() = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(NumFieldToFind)

            'recorremos los campos base
            If ListFieldsBase IsNot Nothing Then
                If ListFieldsBase.Length > 0 Then

                    For Each CampoBase As CLS_DOC_GRL01 In ListFieldsBase
                        BaseCf = New CLS_Template_Fields
                        With BaseCf
                            .Id = CampoBase.Id_Dato01
                            .Description = CampoBase.Dato_Gen
                            .FieldName = CampoBase.Nombre
                            ' F_Obs codes map as "1" to String, "2" to File and "3" to Enum. Any
                            ' other value, including an empty one, falls back to String.
                            Select Case CampoBase.F_Obs
                                Case "1"
                                    .FieldType = "String"
                                Case "2"
                                    .FieldType = "File"
                                Case "3"
                                    .FieldType = "Enum"
                                Case Else
                                    .FieldType = "String"
                            End Select
                            .SectionType = CampoBase.Tipo_Sec
                            .TabIndex = CampoBase.Idx_Tab
                            ' Multiple is True exactly when the source value is "0", and False for
                            ' any other value.
                            .Multiple = IIf(CampoBase.Multiple = "0", True, False)
                        End With

                        'agregamos el campo
                        Fields.Add(BaseCf)

                    Next

                End If
            End If

            'recorremos los campos de tipo  colección
            If ListCoCf IsNot Nothing AndAlso ListCoCf.Count > 0 Then

                ' Every collection field is typed Enum and marked not Multiple, whatever the
                ' source row says.
                For Each coCf As CLS_TemplateFieldInfo In ListCoCf
                    BaseCf = New CLS_Template_Fields
                    With BaseCf
                        .Id = coCf.Id
                        .Description = coCf.Description
                        .FieldName = coCf.FieldName
                        .FieldType = "Enum"
                        .SectionType = coCf.SectionType
                        .TabIndex = coCf.TabIndex
                        .Multiple = False
                    End With

                    Fields.Add(BaseCf)

                Next

            End If


            If ListNumFields IsNot Nothing AndAlso ListNumFields.Length > 0 Then

                ' Numeric rows always become FieldType "Number" with Multiple False. Their Id
                ' comes from Id_Num and their Description from Dato_Num.
                For Each field As CLS_Doc_Num03 In ListNumFields
                    BaseCf = New CLS_Template_Fields
                    With BaseCf
                        .Id = field.Id_Num
                        .Description = field.Dato_Num
                        .FieldName = field.Nombre
                        .FieldType = "Number"
                        .SectionType = field.Tipo_Sec
                        .TabIndex = field.Idx_Tab
                        .Multiple = False
                    End With

                    Fields.Add(BaseCf)
                Next

            End If

            ' Fields come out grouped by source: base rows, then collection rows, then numeric
            ' rows, each group in the order its query returned it.
            Return Fields

        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener los campos de la plantilla: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Toma una coleccion de campos y devuelve una coleccion ordenada por tabindex
    ''' </summary>
    ''' <param name="Fields"></param>
    ''' <returns></returns>
    Public Shared Function SortFieldsByTabIndex(ByVal Fields As CLS_Template_Field_Collection) As CLS_Template_Field_Collection

        ' Returns Nothing for a Nothing or empty input. Otherwise the result holds the same field
        ' objects reordered by TabIndex, ascending.
        Try
            Dim FieldsSorted As New CLS_Template_Field_Collection

            If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                'Creamos una tabla temporal para realizar el ordenamiento
                Dim tblFields As New DataTable("TemplateFields")
                ' The temporary table keeps only name and tab index. The sorted rows are later
                ' matched back to the field objects by those two values.
                With tblFields
                    .Columns.Add("Name", GetType(String))
                    .Columns.Add("TabIndex", GetType(Integer))
                End With

                'Agregamos los campos a la tabla
                For Each Field As CLS_Template_Fields In Fields
                    Dim RowField As DataRow = tblFields.NewRow
                    With RowField
                        .Item("Name") = Field.FieldName
                        .Item("TabIndex") = Field.TabIndex
                        tblFields.Rows.Add(RowField)
                    End With
                Next

                'realizamos el ordenamiento y agregamos los elementos a la coleccion de campos
                Dim drArr As DataRow() = tblFields.Select(String.Empty, "TabIndex", DataViewRowState.CurrentRows)
                If drArr.Length > 0 Then
                    For Each dr As DataRow In drArr
                        For Each Field As CLS_Template_Fields In Fields
                            ' For each sorted row, the first input field with the same trimmed,
                            ' case-insensitive name and the same TabIndex is taken. If two fields
                            ' share both values, that first field is added twice and the second is
                            ' never added.
                            If dr("Name").ToString.Trim.ToUpper = Field.FieldName.Trim.ToUpper AndAlso dr("TabIndex") = Field.TabIndex Then
                                FieldsSorted.Add(Field)
                                Exit For
                            End If
                        Next
                    Next
                End If

                Return FieldsSorted

            Else
                Return Nothing
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("Error al ordenar la lista de campos: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Filtra los campos de una coleccion de campos y devuelve una coleccion con solo los campos base (de la tabla doc_grl01)
    ''' </summary>
    ''' <param name="Fields"></param>
    ''' <returns></returns>
    Public Shared Function getBaseFields(ByVal Fields As CLS_Template_Field_Collection) As CLS_Template_Field_Collection

        ' Keeps the fields whose BaseField value is above 0 and orders them by that value, not by
        ' TabIndex. Returns Nothing when the input is empty or no field qualifies.
        Try

            If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                Dim tblFiltered As New DataTable
                With tblFiltered
                    .Columns.Add("BaeField", GetType(CLS_Template_Fields))
                    .Columns.Add("IDX_TAB", GetType(Integer))
                End With
                For Each field As CLS_Template_Fields In Fields
                    If field IsNot Nothing Then
                        If field.BaseField > 0 Then
                            'si es un campo base, lo agregamos a la tabla
                            Dim drBaseField As DataRow = tblFiltered.NewRow

                            drBaseField("BaeField") = field
                            ' The IDX_TAB column holds BaseField, so the sort below orders by
                            ' BaseField. For example, BaseField values 5 and 2 come out as 2, then
                            ' 5.
                            drBaseField("IDX_TAB") = field.BaseField
                            tblFiltered.Rows.Add(drBaseField)
                        End If
                    End If
                Next

                'filtramos el datatable por el idx_tab
                If tblFiltered.Rows.Count > 0 Then
                    Dim fieldCollection As New CLS_Template_Field_Collection
                    ' The table stores the field objects themselves, so the result shares its
                    ' instances with the input collection.
                    Dim drArr As DataRow() = tblFiltered.Select(String.Empty, "IDX_TAB", DataViewRowState.CurrentRows)
                    If drArr.Length > 0 Then
                        For Each dr As DataRow In drArr
                            If dr("BaeField") IsNot Nothing Then fieldCollection.Add(CType(dr("BaeField"), CLS_Template_Fields))
                        Next
                    End If

                    Return fieldCollection
                End If
            End If

            Return Nothing

        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener los campos base de la colección: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Filtra los campos de la coleccion y devueve solo los campos obligatorios
    ''' </summary>
    ''' <param name="Fields"></param>
    ''' <returns></returns>
    Public Shared Function getMadatoryFields(ByVal Fields As CLS_Template_Field_Collection) As CLS_Template_Field_Collection

        ' Keeps only the fields flagged isMandatory. Returns Nothing when the input is empty or no
        ' field is mandatory, rather than an empty collection.
        Try

            If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                Dim tblFiltered As New DataTable
                With tblFiltered
                    .Columns.Add("BaseField", GetType(CLS_Template_Fields))
                End With

                For Each field As CLS_Template_Fields In Fields
                    If field IsNot Nothing Then
                        If field.isMandatory Then
                            Dim drBaseField As DataRow = tblFiltered.NewRow
                            drBaseField("BaseField") = field
                            tblFiltered.Rows.Add(drBaseField)
                        End If
                    End If
                Next

                If tblFiltered.Rows.Count > 0 Then
                    Dim fieldCollection As New CLS_Template_Field_Collection
                    ' Select is called without a filter or sort expression, so no reordering by
                    ' any column is requested.
                    Dim drArr As DataRow() = tblFiltered.Select()
                    If drArr.Length > 0 Then
                        For Each dr As DataRow In drArr
                            If dr("BaseField") IsNot Nothing Then fieldCollection.Add(CType(dr("BaseField"), CLS_Template_Fields))
                        Next
                    End If

                    Return fieldCollection
                End If
            End If

            Return Nothing

        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener los campos obligatorios: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function


#End Region

End Class


End Namespace
