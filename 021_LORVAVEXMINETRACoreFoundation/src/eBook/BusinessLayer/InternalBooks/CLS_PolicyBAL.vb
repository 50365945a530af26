' Business layer for policy configurations in the internal-books module. It forwards reads to two
' data-access objects, one for configuration headers and one for their field lists, and adds
' validation, saving and deletion rules on top. Save runs ConfigurationIsValid, which relies on
' the four field finders, and then writes the header before replacing its fields, so a header id
' exists whenever fields are stored. GetNextFolio_Serie_AnioMesProceso builds a year-month series
' and draws the next running number for it from the matricula business layer. The class also
' exposes the book's name, description and fixed template layout through IInternalBook.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks

    ''' <summary>
    ''' Inherits the shared internal-book behaviour but shadows ConnectionString, so the setter
    ''' below runs only when the property is reached through a CLS_PolicyBAL-typed reference;
    ''' through a base-typed reference the base property is used instead.
    ''' </summary>
    Public Class CLS_PolicyBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Both data objects are created with each instance and get their connection string only
        ''' through the ConnectionString setter below, so it must be set before any data call.
        ''' </summary>
        Private _PolicyDAL As New CLS_PolicyDAL
        Private _PolicyFieldConfigDAL As New CLS_PolicyFieldConfigDAL

        Public Shadows Property ConnectionString() As String
            Get
                ' The getter reports only the policy DAL's value, while the setter writes the same
                ' value to both DALs to keep them pointed at one database.
                Return _PolicyDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                _PolicyDAL.ConnectionString = value
                _PolicyFieldConfigDAL.ConnectionString = value
            End Set
        End Property

        Public Function GetAllConfigurations() As System.Collections.Generic.List(Of EntityObjects.InternalBooks.CLS_PolicyConfigInfo)
            Return _PolicyDAL.GetAllConfigurations
        End Function
        ''' <summary>
        ''' Two overloads look up a configuration either by numeric id or by its code, and both pass
        ''' straight through to the policy DAL.
        ''' </summary>
        Public Function GetPolicyInfo(ByVal ConfigId As Integer) As EntityObjects.InternalBooks.CLS_PolicyConfigInfo
            Return _PolicyDAL.GetPolicyInfo(ConfigId)
        End Function

        Public Function GetPolicyInfo(ByVal Code As String) As EntityObjects.InternalBooks.CLS_PolicyConfigInfo
            Return _PolicyDAL.GetPolicyInfo(Code)
        End Function

        ''' <summary>
        ''' Returns the stored field rows for one configuration; the id is passed as text to the
        ''' field DAL.
        ''' </summary>
        Public Function GetFieldsConfiguration(ByVal ConfigurationId As String) As System.Collections.Generic.List(Of EntityObjects.InternalBooks.CLS_PolicyFieldConfigInfo)
            Return _PolicyFieldConfigDAL.GetFieldsConfiguration(ConfigurationId)
        End Function

        ''' <summary>
        ''' Returns True or throws, and never returns False, so callers such as Save receive the
        ''' first failed rule as an exception message. Rules are checked in order: header present,
        ''' code non-empty, at least one field, then one field flagged each as group, charge, credit
        ''' and id-captura.
        ''' </summary>
        Public Function ConfigurationIsValid(ByVal PolicyConfig As EntityObjects.InternalBooks.CLS_PolicyConfigInfo, ByVal PolicyFieldConfig As System.Collections.Generic.List(Of EntityObjects.InternalBooks.CLS_PolicyFieldConfigInfo)) As Boolean
            If PolicyConfig Is Nothing Then Throw New Exception("Se debe especificar una configuración válida.")
            If String.IsNullOrEmpty(PolicyConfig.Code) Then Throw New Exception("Se debe especificar un código para la configuración.")
            If PolicyFieldConfig Is Nothing OrElse PolicyFieldConfig.Count <= 0 Then Throw New Exception("Se debe especificar al menos un campo para la configuración.")
            ' Each finder returns the first flagged field or Nothing, so a list holding several
            ' group fields still passes; only a missing flag fails.
            If GetGroupField(PolicyFieldConfig) Is Nothing Then Throw New Exception("Se debe especificar un campo de Grupo para la configuración.")
            If GetChargeField(PolicyFieldConfig) Is Nothing Then Throw New Exception("Se debe especificar un campo de Cargo para la configuración.")
            If GetCreditField(PolicyFieldConfig) Is Nothing Then Throw New Exception("Se debe especificar un campo de Cargo para la configuración.")
            If GetIdCapturaField(PolicyFieldConfig) Is Nothing Then Throw New Exception("Se debe especificar un campo de Serie Folio para la configuración.")
            Return True
        End Function

        ''' <summary>
        ''' Scans in list order and stops at the first field with IsGroup set; a null list or no
        ''' match returns Nothing rather than raising an error. Any exception during the scan is
        ''' printed and then rethrown as a new Exception that carries only the formatted message.
        ''' </summary>
        Public Function GetGroupField(ByVal PolicyFieldConfig As System.Collections.Generic.List(Of EntityObjects.InternalBooks.CLS_PolicyFieldConfigInfo)) As EntityObjects.InternalBooks.CLS_PolicyFieldConfigInfo
            Dim oPFieldConfigInfo As CLS_PolicyFieldConfigInfo = Nothing
            Try
                If Not PolicyFieldConfig Is Nothing Then
                    For Each Field As CLS_PolicyFieldConfigInfo In PolicyFieldConfig
                        If Field.IsGroup Then
                            oPFieldConfigInfo = Field
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                Dim mensaje As String = String.Format("Ocurrió un error al obtener información para Campo: {0}", ex.Message)
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try
            Return oPFieldConfigInfo
        End Function

        ''' <summary>
        ''' Same first-match scan as GetGroupField, keyed on IsCharge.
        ''' </summary>
        Public Function GetChargeField(ByVal PolicyFieldConfig As System.Collections.Generic.List(Of EntityObjects.InternalBooks.CLS_PolicyFieldConfigInfo)) As EntityObjects.InternalBooks.CLS_PolicyFieldConfigInfo
            Dim oPFieldConfigInfo As CLS_PolicyFieldConfigInfo = Nothing
            Try
                If Not PolicyFieldConfig Is Nothing Then
                    For Each Field As CLS_PolicyFieldConfigInfo In PolicyFieldConfig
                        If Field.IsCharge Then
                            oPFieldConfigInfo = Field
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                Dim mensaje As String = String.Format("Ocurrió un error al obtener información para Campo: {0}", ex.Message)
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try
            Return oPFieldConfigInfo
        End Function

        ''' <summary>
        ''' Same first-match scan as GetGroupField, keyed on IsCredit.
        ''' </summary>
        Public Function GetCreditField(ByVal PolicyFieldConfig As System.Collections.Generic.List(Of EntityObjects.InternalBooks.CLS_PolicyFieldConfigInfo)) As EntityObjects.InternalBooks.CLS_PolicyFieldConfigInfo
            Dim oPFieldConfigInfo As CLS_PolicyFieldConfigInfo = Nothing
            Try
                If Not PolicyFieldConfig Is Nothing Then
                    For Each Field As CLS_PolicyFieldConfigInfo In PolicyFieldConfig
                        If Field.IsCredit Then
                            oPFieldConfigInfo = Field
                            Exit For
                        End If
                    Next
                End If

            Catch ex As Exception
                Dim mensaje As String = String.Format("Ocurrió un error al obtener información para Campo: {0}", ex.Message)
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try
            Return oPFieldConfigInfo
        End Function

        ''' <summary>
        ''' Same first-match scan as GetGroupField, keyed on IsIdCaptura.
        ''' </summary>
        Public Function GetIdCapturaField(ByVal PolicyFieldConfig As System.Collections.Generic.List(Of EntityObjects.InternalBooks.CLS_PolicyFieldConfigInfo)) As EntityObjects.InternalBooks.CLS_PolicyFieldConfigInfo
            Dim oPFieldConfigInfo As CLS_PolicyFieldConfigInfo = Nothing
            Try
                If Not PolicyFieldConfig Is Nothing Then
                    For Each Field As CLS_PolicyFieldConfigInfo In PolicyFieldConfig
                        If Field.IsIdCaptura Then
                            oPFieldConfigInfo = Field
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                Dim mensaje As String = String.Format("Ocurrió un error al obtener información para Campo: {0}", ex.Message)
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try
            Return oPFieldConfigInfo
        End Function

        ''' <summary>
        ''' Implements the interface's help table by returning the policy DAL's table unchanged.
        ''' </summary>
        Public Function GetSimpleHelpTable() As System.Data.DataTable Implements eBook.BusinessLayer.InternalBooks.IInternalBook.GetSimpleHelpTable
            Return _PolicyDAL.GetSimpleHelpTable
        End Function

        ''' <summary>
        ''' Builds a series from the last two digits of the year and the two-digit month, takes the
        ''' next running number for that series from CLS_MatriculaBAL, and returns series and number
        ''' joined into one integer.
        ''' </summary>
        Public Function GetNextFolio_Serie_AnioMesProceso(ByVal AnioProceso As Integer, ByVal MesProceso As Integer, ByVal m_IdCapturaContable As Integer) As Integer
            Dim sql As String
            Dim _anioProceso As String
            Dim _mesProceso As String
            Dim Folio As Integer = 0
            Dim _mat As CLS_MatriculaInfo
            Dim _SerieAplicar As String
            Try
                ' Mid converts the integer to text first, so AnioProceso 2024 yields "24"; a year
                ' with fewer than four digits yields a shorter piece.
                _anioProceso = Mid(AnioProceso, 3, 2)
                _mesProceso = Mid(MesProceso, 1, 2)
                ' Months 1 to 9 come back as one character and get a leading zero: MesProceso 3
                ' becomes "03", while 11 stays "11".
                If Len(_mesProceso) = 1 Then
                    _mesProceso = "0" & MesProceso.ToString.Trim
                End If
                ' For year 2024 and month 3 the series is "2403".
                _SerieAplicar = _anioProceso.ToString.Trim + _mesProceso.ToString.Trim
                sql = String.Format("SELECT * FROM Policy Where ConfigurationId={0} and {1}={2}",
                                    m_IdCapturaContable, _anioProceso, _mesProceso)
                Dim NextFol As Integer = 0
                Dim ClsMatBal As New CLS_MatriculaBAL()
                _mat = ClsMatBal.GetMatriculas(_SerieAplicar)
                ' When no record exists under the series, the second lookup, any new record
                ' starting at NextFol 1, and the read-and-advance all use _SerieAplicar as their
                ' key. The returned number begins with _SerieAplicar.
                If _mat Is Nothing Then
                    _mat = ClsMatBal.GetMatriculas(_SerieAplicar)
                    If _mat Is Nothing Then
                        _mat = New CLS_MatriculaInfo()
                        _mat.Serie = _SerieAplicar
                        ' For series "2403" the description becomes "TRAN01 20403", because a "0"
                        ' is spliced in after the series' first character.
                        _mat.Descripcion = "TRAN01 " + Mid(_SerieAplicar, 1, 1) + "0" + Mid(_SerieAplicar, 2, 10)
                        _mat.NextFol = 1
                        ClsMatBal.Insert(_mat)
                    End If
                    ' Both branches end the same way: GetFolio supplies the number used below, and
                    ' UpdateFol is then called with the same series key.
                    NextFol = ClsMatBal.GetFolio(_SerieAplicar)
                    ClsMatBal.UpdateFol(_SerieAplicar)
                Else
                    NextFol = ClsMatBal.GetFolio(_SerieAplicar)
                    ClsMatBal.UpdateFol(_SerieAplicar)
                End If
                Dim strFolio As String = NextFol.ToString.Trim
                ' The running number is padded to five digits and appended, so series "2403" and
                ' NextFol 7 give "240300007", returned as 240300007. PadLeft never truncates, so a
                ' number of 100000 or more makes "2403100000", which is above Integer.MaxValue;
                ' CInt then throws an OverflowException, and the catch below rewraps it.
                Folio = CInt(_SerieAplicar + strFolio.PadLeft(5, "0"c))
            Catch ex As Exception
                Dim mensaje As String = String.Format("Ocurrió un error al obtener información para siguiente Folio: {0}", ex.Message)
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try
            Return Folio
        End Function
        ''' <summary>
        ''' Validates first, then inserts or updates the header, then replaces the whole field list,
        ''' and returns the header id. Any failure, including a validation rule, reaches the caller
        ''' as a new Exception with a prefixed message.
        ''' </summary>
        Public Function Save(ByVal PolicyConfigInfo As EntityObjects.InternalBooks.CLS_PolicyConfigInfo, ByVal Fields As System.Collections.Generic.List(Of EntityObjects.InternalBooks.CLS_PolicyFieldConfigInfo)) As Integer
            Dim id As Integer
            Try
                If ConfigurationIsValid(PolicyConfigInfo, Fields) Then
                    ' An Id of 0 marks a new configuration. Insert's return value is written back
                    ' into the caller's object so that the field rows below, and the caller, see
                    ' the new id.
                    If PolicyConfigInfo.Id = 0 Then
                        PolicyConfigInfo.Id = _PolicyDAL.Insert(PolicyConfigInfo)
                    Else
                        _PolicyDAL.Update(PolicyConfigInfo)
                    End If
                    If Not Fields Is Nothing AndAlso Fields.Count > 0 Then
                        ' Existing fields for this id are cleared and the given list is inserted
                        ' again, each field stamped with the header id. Any field left out of the
                        ' list is therefore gone after saving.
                        _PolicyFieldConfigDAL.ClearFields(PolicyConfigInfo.Id)
                        For Each Field As EntityObjects.InternalBooks.CLS_PolicyFieldConfigInfo In Fields
                            Field.ConfigurationId = PolicyConfigInfo.Id
                            _PolicyFieldConfigDAL.Insert(Field)
                        Next
                    End If
                    Return PolicyConfigInfo.Id
                End If
            Catch ex As Exception
                Dim mensaje As String = String.Format("Ocurrió un error al obtener información para siguiente Folio: {0}", ex.Message)
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try
            Return id
        End Function


        ''' <summary>
        ''' Marks deletion by negating the Id and passing the object to the DAL's Update: Id 15
        ''' becomes -15, while an Id that is already negative is passed unchanged. The caller's
        ''' object keeps the negated Id afterwards.
        ''' </summary>
        Public Function Delete(ByVal PolicyConfigInfo As EntityObjects.InternalBooks.CLS_PolicyConfigInfo) As Boolean
            Try
                If Not PolicyConfigInfo Is Nothing AndAlso PolicyConfigInfo.Id <> 0 Then
                    If (PolicyConfigInfo.Id > 0) Then PolicyConfigInfo.Id *= -1
                    _PolicyDAL.Update(PolicyConfigInfo)
                    Return True
                End If
                ' A null object or an Id of 0 reaches this throw. The catch below then wraps it,
                ' so the caller sees both messages joined.
                Throw New Exception("Se necesita especificar criterio adecuado para eliminar el documento de grupo.")
            Catch ex As Exception
                Dim mensaje As String = String.Format("Ocurrió un error al eliminar información de documento de grupo Error: {0}", ex.Message)
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try
        End Function

        ''' <summary>
        ''' Hands the header and its field list to the DAL, which builds the group help table.
        ''' </summary>
        Public Function GetGroupHelpDocuments(ByVal PolicyConfigInfo As EntityObjects.InternalBooks.CLS_PolicyConfigInfo, ByVal PolicyFieldList As System.Collections.Generic.List(Of EntityObjects.InternalBooks.CLS_PolicyFieldConfigInfo)) As System.Data.DataTable
            Return _PolicyDAL.GetGroupHelpDocuments(PolicyConfigInfo, PolicyFieldList)
        End Function

        ''' <summary>
        ''' Public constant that stands apart from FixedHeaderTable, which returns its own literal
        ''' True.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True
        Public ReadOnly Property BookName() As String Implements eBook.BusinessLayer.InternalBooks.IInternalBook.BookName
            Get
                Return "Cuentas por cobrar"
            End Get
        End Property
        Public ReadOnly Property BookDescription() As String Implements eBook.BusinessLayer.InternalBooks.IInternalBook.BookDescription
            Get
                Return "Archivo de Polizas"
            End Get
        End Property
        Public ReadOnly Property Version() As String Implements eBook.BusinessLayer.InternalBooks.IInternalBook.Version
            Get
                Return "5.1.0.36"
            End Get

        End Property
        Public ReadOnly Property FixedHeaderTable() As Boolean Implements eBook.BusinessLayer.InternalBooks.IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property
        ''' <summary>
        ''' Builds a fresh collection on each call, holding seven read-only, mandatory fields in
        ''' section "E". They stack vertically at X 5 with Y rising by 20 from 5 to 125, and
        ''' TabIndex rising by 4 from 0 to 24.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements eBook.BusinessLayer.InternalBooks.IInternalBook.GetTemplateFieldStruct
            Dim _StructField As CLS_Template_Fields
            Try
                Dim _Field_Collection As New CLS_Template_Field_Collection
                _StructField = New CLS_Template_Fields
                With _StructField
                    ' Only this first field sets BaseField and Unique; the other fields leave
                    ' those properties at whatever the CLS_Template_Fields constructor gives them.
                    .BaseField = 1
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Serie / Folio"
                    .FieldName = "Id_CapturaFolio"
                    .FieldType = "Number"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 0
                    .Unique = True
                    _Field_Collection.Add(_StructField)
                End With
                _StructField = New CLS_Template_Fields
                With _StructField
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Matricula"
                    .FieldName = "Matricula"
                    .FieldType = "Text"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 4
                    _Field_Collection.Add(_StructField)
                End With
                _StructField = New CLS_Template_Fields
                With _StructField
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Id_CentroCostos"
                    .FieldName = "Id_CentroCostos"
                    .FieldType = "Number"
                    .isMandatory = True
                    .Length = 50
                    ' From this field on, each entry carries a letter (B, C, G, H, M), while the
                    ' first two leave Letter empty.
                    .Letter = "B"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 8
                    _Field_Collection.Add(_StructField)
                End With
                _StructField = New CLS_Template_Fields
                With _StructField
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Id_Cuenta"
                    .FieldName = "Id_Cuenta"
                    .FieldType = "Number"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "C"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 12
                    _Field_Collection.Add(_StructField)
                End With
                _StructField = New CLS_Template_Fields
                With _StructField
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Referencia"
                    .FieldName = "Referencia"
                    .FieldType = "Text"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "G"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 16
                    _Field_Collection.Add(_StructField)
                End With
                _StructField = New CLS_Template_Fields
                With _StructField
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Importe"
                    .FieldName = "Importe"
                    .FieldType = "Number"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "H"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 20
                    _Field_Collection.Add(_StructField)
                End With
                _StructField = New CLS_Template_Fields
                With _StructField
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Tipo Asiento"
                    .FieldName = "TipoAsiento"
                    .FieldType = "Number"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "M"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 24
                    _Field_Collection.Add(_StructField)
                End With
                Return _Field_Collection
            Catch ex As Exception
                ' The error is printed and the same exception object is thrown on to the caller.
                Console.WriteLine("Ocurrió un error al Obtener la estructura de la Matricula Error:" & ex.Message)
                Throw ex
            End Try
        End Function
    End Class
End Namespace
