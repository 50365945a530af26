' Reads a payroll CFD XML file and turns each perception, deduction, overtime and incapacity entry
' into a row of a "Producto" book dataset. A row is added only when its code is not already stored
' for that kind of entry and was not already added earlier in the same pass.
' GetProductTrabajadorFromXML builds that dataset. The first SaveProductTrabajador overload writes
' it out through Update, and the second merges its rows into a dataset the caller passes by
' reference. The nested eSupplier class builds or refreshes a saved supplier view that shows six
' fields in one column and hides all other fields. Every helper object created here receives the
' same ConnectionString member before it is used.
Imports CFDLib.Interfaces
Imports CFDLib.Entities
Imports Cryptography
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Namespace Business
    Partial Public Class CLS_AdditionalComponentsBAL

        ''' <summary>
        ''' Obtienes los productos/servicios de tipo Trabajador
        ''' </summary>
        Partial Public Class eProductTrabajador
            Inherits CLS_ProductTrabajadorBAL

            ''' <summary>
            ''' Reads the file once as raw text to choose the schema version, then loads it again
            ''' through that version's Comprobante type and gets the payroll data from
            ''' CLS_ReciboBAL.GetNominaObject. Returns Nothing when the text matches neither the 3.2
            ''' nor the 3.3 test, or when XmlPath is empty. Otherwise it returns a dataset that
            ''' holds only the new rows, each with price 0 and IsVisibleIn set to the kind of entry
            ''' it came from.
            ''' </summary>
            Public Function GetProductTrabajadorFromXML(XmlPath As String) As CLS_BookDataset
                ' The raw text is used only for the version substring tests that follow. All
                ' payroll values are read later from the parsed objects.
                Dim Comprobante As New CLS_ComprobanteInfo With {.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)}

                ' InStr returns a 1-based position, or 0 when there is no match, and Or combines
                ' the two integers, so any nonzero result means either spelling was found. For
                ' example, positions 0 and 40 give 40, which If treats as True. Both
                ' capitalisations are tested because InStr is case-sensitive under the default
                ' Option Compare Binary.
                If InStr(1, Comprobante.CFDXML, "Version=""3.2""") Or InStr(1, Comprobante.CFDXML, "version=""3.2""") Then
                    Try
                        ' When the path is empty, the block is skipped and execution falls through
                        ' to the Return Nothing at the end of the function.
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim CFDBAL As New CLS_ReciboBAL
                            CFDBAL.ConnectionString = ConnectionString
                            EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            Dim Nomina As NominaEntity = CFDBAL.GetNominaObject(XmlPath)

                            ' Creates a fresh "Producto" dataset. The rows added below stay in
                            ' memory until a caller runs Update or merges them elsewhere.
                            Dim nProductos As New CLS_BookDataset("Producto", "Datos del Producto", Nothing, ConnectionString)

                            With nProductos

                                If Not Nomina.PercepcionesEntity Is Nothing Then

                                    ' Each perception's Clave is looked up among stored products
                                    ' using a sample whose BarCode is VALUE_EsPorcepcion. The
                                    ' lookup criteria therefore pair the code with the perception
                                    ' kind, not the code alone.
                                    If Nomina.PercepcionesEntity.PersepcionEntity IsNot Nothing AndAlso Nomina.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                                        Dim ClaveProdServXML As String = String.Empty

                                        For Each nPersepcionesEntity As PercepcionEntity In Nomina.PercepcionesEntity.PersepcionEntity
                                            ClaveProdServXML = nPersepcionesEntity.Clave
                                            ' A new CLS_ProductTrabajadorBAL is created for each
                                            ' entry, so a payroll with N perceptions makes N
                                            ' separate FindBy calls.
                                            Dim Productos As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo) = (New CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}).FindBy(New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = ClaveProdServXML, .BarCode = CLS_BookConstants.VALUE_EsPorcepcion})

                                            ' Deduplication happens in two levels: first against
                                            ' stored products, then against rows already added to
                                            ' this dataset. For example, with two perceptions
                                            ' sharing Clave "001" and neither one stored, the
                                            ' first adds a row and the second finds that row
                                            ' through Select and is skipped.
                                            If Productos Is Nothing OrElse Productos.Count <= 0 Then
                                                ' The filter compares only the Code column. A later
                                                ' deduction, overtime or incapacity entry whose code
                                                ' equals a perception code already added in this
                                                ' pass is therefore skipped, even though its kind
                                                ' differs.
                                                Dim Values() As DataRow = nProductos.HeaderTable.Select(CLS_BookConstants.FIELD_Code & "='" & ClaveProdServXML & "'")
                                                If Values Is Nothing OrElse Values.Count <= 0 Then
                                                    Dim oRow As DataRow = nProductos.HeaderTable.NewRow
                                                    oRow(CLS_BookConstants.FIELD_Code) = ClaveProdServXML
                                                    oRow(CLS_BookConstants.FIELD_Name) = CLS_BookConstants.VALUE_Name_DefaultValue
                                                    oRow(CLS_BookConstants.FIELD_Description) = nPersepcionesEntity.Concepto
                                                    ' Val(0) yields the Double 0, so every product
                                                    ' created here starts with a zero price.
                                                    oRow(CLS_BookConstants.FIELD_Price) = Val(0)
                                                    ' IsVisibleIn stores the same constant that was used
                                                    ' as BarCode in the lookup, which ties the saved row
                                                    ' to its entry kind.
                                                    oRow(CLS_BookConstants.FIELD_IsVisibleIn) = CLS_BookConstants.VALUE_EsPorcepcion
                                                    nProductos.HeaderTable.Rows.Add(oRow)
                                                End If
                                            End If
                                        Next
                                    End If

                                End If

                                ' Deductions follow the same steps with VALUE_EsDeduccion. Count
                                ' is read directly from DeduccionEntity once DeduccionesEntity is
                                ' non-null, so that inner collection must also be present.
                                If Not Nomina.DeduccionesEntity Is Nothing AndAlso Nomina.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                                    Dim ClaveProdServXML As String = String.Empty

                                    For Each nDeduccionesEntity As DeduccionEntity In Nomina.DeduccionesEntity.DeduccionEntity
                                        ClaveProdServXML = nDeduccionesEntity.Clave
                                        Dim Productos As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo) = (New CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}).FindBy(New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = ClaveProdServXML, .BarCode = CLS_BookConstants.VALUE_EsDeduccion})

                                        If Productos Is Nothing OrElse Productos.Count <= 0 Then
                                            Dim Values() As DataRow = nProductos.HeaderTable.Select(CLS_BookConstants.FIELD_Code & "='" & ClaveProdServXML & "'")
                                            If Values Is Nothing OrElse Values.Count <= 0 Then
                                                Dim oRow As DataRow = nProductos.HeaderTable.NewRow
                                                oRow(CLS_BookConstants.FIELD_Code) = ClaveProdServXML
                                                oRow(CLS_BookConstants.FIELD_Name) = CLS_BookConstants.VALUE_Name_DefaultValue
                                                oRow(CLS_BookConstants.FIELD_Description) = nDeduccionesEntity.Concepto
                                                oRow(CLS_BookConstants.FIELD_Price) = Val(0)
                                                oRow(CLS_BookConstants.FIELD_IsVisibleIn) = CLS_BookConstants.VALUE_EsDeduccion
                                                nProductos.HeaderTable.Rows.Add(oRow)
                                            End If
                                        End If

                                    Next
                                End If

                                ' Overtime entries use TipoHoras as both the code and the
                                ' description, so the saved description repeats the code text.
                                If Not Nomina.HorasExtraEntity Is Nothing AndAlso Nomina.HorasExtraEntity.Count > 0 Then
                                    Dim ClaveProdServXML As String = String.Empty

                                    For Each nHorasExtraEntity As HoraExtraEntity In Nomina.HorasExtraEntity
                                        ClaveProdServXML = nHorasExtraEntity.TipoHoras
                                        Dim Productos As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo) = (New CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}).FindBy(New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = ClaveProdServXML, .BarCode = CLS_BookConstants.VALUE_EsHora_Extra})

                                        If Productos Is Nothing OrElse Productos.Count <= 0 Then
                                            Dim Values() As DataRow = nProductos.HeaderTable.Select(CLS_BookConstants.FIELD_Code & "='" & ClaveProdServXML & "'")
                                            If Values Is Nothing OrElse Values.Count <= 0 Then
                                                Dim oRow As DataRow = nProductos.HeaderTable.NewRow
                                                oRow(CLS_BookConstants.FIELD_Code) = ClaveProdServXML
                                                oRow(CLS_BookConstants.FIELD_Name) = CLS_BookConstants.VALUE_Name_DefaultValue
                                                oRow(CLS_BookConstants.FIELD_Description) = nHorasExtraEntity.TipoHoras
                                                oRow(CLS_BookConstants.FIELD_Price) = Val(0)
                                                oRow(CLS_BookConstants.FIELD_IsVisibleIn) = CLS_BookConstants.VALUE_EsHora_Extra
                                                nProductos.HeaderTable.Rows.Add(oRow)
                                            End If
                                        End If
                                    Next
                                End If

                                ' Incapacity entries use TipoIncapacidad as the code, and the same
                                ' value also chooses the description text in the Select Case
                                ' below.
                                If Not Nomina.IncapacidadEntity Is Nothing AndAlso Nomina.IncapacidadEntity.Count > 0 Then
                                    Dim ClaveProdServXML As String = String.Empty

                                    For Each nIncapacidadEntity As IncapacidadEntity In Nomina.IncapacidadEntity
                                        ClaveProdServXML = nIncapacidadEntity.TipoIncapacidad
                                        Dim Productos As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo) = (New CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}).FindBy(New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = ClaveProdServXML, .BarCode = CLS_BookConstants.VALUE_EsIncapacidad})

                                        If Productos Is Nothing OrElse Productos.Count <= 0 Then
                                            Dim Values() As DataRow = nProductos.HeaderTable.Select(CLS_BookConstants.FIELD_Code & "='" & ClaveProdServXML & "'")
                                            If Values Is Nothing OrElse Values.Count <= 0 Then
                                                Dim oRow As DataRow = nProductos.HeaderTable.NewRow
                                                oRow(CLS_BookConstants.FIELD_Code) = ClaveProdServXML
                                                oRow(CLS_BookConstants.FIELD_Name) = CLS_BookConstants.VALUE_Name_DefaultValue
                                                ' Only the three listed incapacity types get a
                                                ' description. Any other value leaves the
                                                ' Description column unassigned in the new row.
                                                Select Case nIncapacidadEntity.TipoIncapacidad
                                                    Case CFDCFDTiposNext.c_TipoIncapacidad.Enfermedad_General
                                                        oRow(CLS_BookConstants.FIELD_Description) = "Enfermedad General"
                                                    Case CFDCFDTiposNext.c_TipoIncapacidad.Maternidad
                                                        oRow(CLS_BookConstants.FIELD_Description) = "Maternidad"
                                                    Case CFDCFDTiposNext.c_TipoIncapacidad.Riesgo_de_trabajo
                                                        oRow(CLS_BookConstants.FIELD_Description) = "Riesgo de trabajo"
                                                End Select
                                                oRow(CLS_BookConstants.FIELD_Price) = Val(0)
                                                oRow(CLS_BookConstants.FIELD_IsVisibleIn) = CLS_BookConstants.VALUE_EsIncapacidad
                                                nProductos.HeaderTable.Rows.Add(oRow)
                                            End If
                                        End If
                                    Next
                                End If

                                ' Returning from inside the With and Try blocks ends the method
                                ' with the filled dataset, so the final Return Nothing is not
                                ' reached on this path.
                                Return nProductos
                            End With
                        End If

                    Catch ex As Exception
                        ' Any failure from reading, parsing or lookup is rethrown as a plain
                        ' Exception that carries only the original message. Callers therefore see
                        ' the base type without the inner exception.
                        Throw New Exception(ex.Message)
                    End Try
                ElseIf InStr(1, Comprobante.CFDXML, "Version=""3.3""") Or InStr(1, Comprobante.CFDXML, "Version=""3.3""") Then
                    ' The 3.3 path repeats the 3.2 steps line for line, except that it loads the
                    ' file through the cfdv3_3 Comprobante type. Any change to how rows are built
                    ' must be made in both branches to keep them consistent.
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim CFDBAL As New CLS_ReciboBAL
                            CFDBAL.ConnectionString = ConnectionString
                            EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim Nomina As NominaEntity = CFDBAL.GetNominaObject(XmlPath)

                            Dim nProductos As New CLS_BookDataset("Producto", "Datos del Producto", Nothing, ConnectionString)

                            With nProductos

                                If Not Nomina.PercepcionesEntity Is Nothing Then
                                    If Nomina.PercepcionesEntity.PersepcionEntity IsNot Nothing AndAlso Nomina.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                                        Dim ClaveProdServXML As String = String.Empty

                                        For Each nPersepcionesEntity As PercepcionEntity In Nomina.PercepcionesEntity.PersepcionEntity
                                            ClaveProdServXML = nPersepcionesEntity.Clave
                                            Dim Productos As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo) = (New CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}).FindBy(New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = ClaveProdServXML, .BarCode = CLS_BookConstants.VALUE_EsPorcepcion})

                                            If Productos Is Nothing OrElse Productos.Count <= 0 Then
                                                Dim Values() As DataRow = nProductos.HeaderTable.Select(CLS_BookConstants.FIELD_Code & "='" & ClaveProdServXML & "'")
                                                If Values Is Nothing OrElse Values.Count <= 0 Then
                                                    Dim oRow As DataRow = nProductos.HeaderTable.NewRow
                                                    oRow(CLS_BookConstants.FIELD_Code) = ClaveProdServXML
                                                    oRow(CLS_BookConstants.FIELD_Name) = CLS_BookConstants.VALUE_Name_DefaultValue
                                                    oRow(CLS_BookConstants.FIELD_Description) = nPersepcionesEntity.Concepto
                                                    oRow(CLS_BookConstants.FIELD_Price) = Val(0)
                                                    oRow(CLS_BookConstants.FIELD_IsVisibleIn) = CLS_BookConstants.VALUE_EsPorcepcion
                                                    nProductos.HeaderTable.Rows.Add(oRow)
                                                End If
                                            End If
                                        Next
                                    End If
                                End If

                                ' The deduction handling matches the 3.2 branch: kind
                                ' VALUE_EsDeduccion, Concepto as the description, and the same
                                ' code-only in-dataset check.
                                If Not Nomina.DeduccionesEntity Is Nothing AndAlso Nomina.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                                    Dim ClaveProdServXML As String = String.Empty

                                    For Each nDeduccionesEntity As DeduccionEntity In Nomina.DeduccionesEntity.DeduccionEntity
                                        ClaveProdServXML = nDeduccionesEntity.Clave
                                        Dim Productos As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo) = (New CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}).FindBy(New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = ClaveProdServXML, .BarCode = CLS_BookConstants.VALUE_EsDeduccion})

                                        If Productos Is Nothing OrElse Productos.Count <= 0 Then
                                            Dim Values() As DataRow = nProductos.HeaderTable.Select(CLS_BookConstants.FIELD_Code & "='" & ClaveProdServXML & "'")
                                            If Values Is Nothing OrElse Values.Count <= 0 Then
                                                Dim oRow As DataRow = nProductos.HeaderTable.NewRow
                                                oRow(CLS_BookConstants.FIELD_Code) = ClaveProdServXML
                                                oRow(CLS_BookConstants.FIELD_Name) = CLS_BookConstants.VALUE_Name_DefaultValue
                                                oRow(CLS_BookConstants.FIELD_Description) = nDeduccionesEntity.Concepto
                                                oRow(CLS_BookConstants.FIELD_Price) = Val(0)
                                                oRow(CLS_BookConstants.FIELD_IsVisibleIn) = CLS_BookConstants.VALUE_EsDeduccion
                                                nProductos.HeaderTable.Rows.Add(oRow)
                                            End If
                                        End If

                                    Next
                                End If

                                ' Overtime again uses TipoHoras for both the code and the
                                ' description.
                                If Not Nomina.HorasExtraEntity Is Nothing AndAlso Nomina.HorasExtraEntity.Count > 0 Then
                                    Dim ClaveProdServXML As String = String.Empty

                                    For Each nHorasExtraEntity As HoraExtraEntity In Nomina.HorasExtraEntity
                                        ClaveProdServXML = nHorasExtraEntity.TipoHoras
                                        Dim Productos As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo) = (New CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}).FindBy(New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = ClaveProdServXML, .BarCode = CLS_BookConstants.VALUE_EsHora_Extra})

                                        If Productos Is Nothing OrElse Productos.Count <= 0 Then
                                            Dim Values() As DataRow = nProductos.HeaderTable.Select(CLS_BookConstants.FIELD_Code & "='" & ClaveProdServXML & "'")
                                            If Values Is Nothing OrElse Values.Count <= 0 Then
                                                Dim oRow As DataRow = nProductos.HeaderTable.NewRow
                                                oRow(CLS_BookConstants.FIELD_Code) = ClaveProdServXML
                                                oRow(CLS_BookConstants.FIELD_Name) = CLS_BookConstants.VALUE_Name_DefaultValue
                                                oRow(CLS_BookConstants.FIELD_Description) = nHorasExtraEntity.TipoHoras
                                                oRow(CLS_BookConstants.FIELD_Price) = Val(0)
                                                oRow(CLS_BookConstants.FIELD_IsVisibleIn) = CLS_BookConstants.VALUE_EsHora_Extra
                                                nProductos.HeaderTable.Rows.Add(oRow)
                                            End If
                                        End If
                                    Next
                                End If

                                If Not Nomina.IncapacidadEntity Is Nothing AndAlso Nomina.IncapacidadEntity.Count > 0 Then
                                    Dim ClaveProdServXML As String = String.Empty

                                    For Each nIncapacidadEntity As IncapacidadEntity In Nomina.IncapacidadEntity
                                        ' The incapacity code comes from TipoIncapacidad, and the
                                        ' same value is later matched against the
                                        ' c_TipoIncapacidad members to choose the description.
                                        ClaveProdServXML = nIncapacidadEntity.TipoIncapacidad
                                        Dim Productos As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo) = (New CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}).FindBy(New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = ClaveProdServXML, .BarCode = CLS_BookConstants.VALUE_EsIncapacidad})

                                        If Productos Is Nothing OrElse Productos.Count <= 0 Then
                                            Dim Values() As DataRow = nProductos.HeaderTable.Select(CLS_BookConstants.FIELD_Code & "='" & ClaveProdServXML & "'")
                                            If Values Is Nothing OrElse Values.Count <= 0 Then
                                                Dim oRow As DataRow = nProductos.HeaderTable.NewRow
                                                oRow(CLS_BookConstants.FIELD_Code) = ClaveProdServXML
                                                oRow(CLS_BookConstants.FIELD_Name) = CLS_BookConstants.VALUE_Name_DefaultValue
                                                Select Case nIncapacidadEntity.TipoIncapacidad
                                                    Case CFDCFDTiposNext.c_TipoIncapacidad.Enfermedad_General
                                                        oRow(CLS_BookConstants.FIELD_Description) = "Enfermedad General"
                                                    Case CFDCFDTiposNext.c_TipoIncapacidad.Maternidad
                                                        oRow(CLS_BookConstants.FIELD_Description) = "Maternidad"
                                                    Case CFDCFDTiposNext.c_TipoIncapacidad.Riesgo_de_trabajo
                                                        oRow(CLS_BookConstants.FIELD_Description) = "Riesgo de trabajo"
                                                End Select
                                                oRow(CLS_BookConstants.FIELD_Price) = Val(0)
                                                oRow(CLS_BookConstants.FIELD_IsVisibleIn) = CLS_BookConstants.VALUE_EsIncapacidad
                                                nProductos.HeaderTable.Rows.Add(oRow)
                                            End If
                                        End If
                                    Next
                                End If

                                ' Same exit as the 3.2 branch: the dataset holds only entries that
                                ' were neither stored nor already added in this pass.
                                Return nProductos
                            End With
                        End If

                    Catch ex As Exception
                        ' Rethrown the same way as in the 3.2 branch, with only the message kept.
                        Throw New Exception(ex.Message)
                    End Try
                End If

                ' Reached when the text matches neither version test or when XmlPath is empty.
                Return Nothing
            End Function


            ''' <summary>
            ''' Builds the dataset from the XML and writes it through Update only when at least one
            ''' new row exists. A Nothing result or an empty table means nothing is written.
            ''' </summary>
            Public Function SaveProductTrabajador(XmlPath As String) As Integer
                Dim productos As CLS_BookDataset = GetProductTrabajadorFromXML(XmlPath)

                ' GetProductTrabajadorFromXML returns Nothing for unrecognised versions, so this
                ' check guards the HeaderTable access below.
                If Not productos Is Nothing Then
                    If Not productos.HeaderTable Is Nothing AndAlso productos.HeaderTable.Rows.Count > 0 Then
                        productos.Update()
                    End If
                End If
            End Function

            ''' <summary>
            ''' Merge overload. When the caller's dataset is Nothing, it is replaced by the freshly
            ''' built one. When it has rows, each new row whose Code is not already present is
            ''' copied in. When its table exists but is empty, nothing is merged and the built rows
            ''' are discarded. All of these paths return True.
            ''' </summary>
            Public Function SaveProductTrabajador(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Boolean
                Dim bookDSet As CLS_BookDataset = GetProductTrabajadorFromXML(XmlPath)

                If Not BookDataSet Is Nothing Then
                    If Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                        ' When the XML produced no new rows, the caller's dataset is left exactly
                        ' as it was.
                        If bookDSet Is Nothing OrElse bookDSet.HeaderTable Is Nothing OrElse bookDSet.HeaderTable.Rows.Count <= 0 Then
                            Return True
                        Else
                            With bookDSet
                                For Each srcRow As DataRow In .HeaderTable.Rows
                                    ' NewRow is called on the target table, so the copy follows
                                    ' the caller's schema. Values are then copied column by column
                                    ' by name, which requires every source column to exist in the
                                    ' target table.
                                    Dim newRow As DataRow = BookDataSet.HeaderTable.NewRow

                                    For Each col As DataColumn In .HeaderTable.Columns
                                        newRow(col.ColumnName) = srcRow(col.ColumnName)
                                    Next

                                    ' The duplicate check compares Code only, as in the builder.
                                    ' For example, if the caller already holds code "002" from any
                                    ' kind of entry, an incoming "002" row is not added.
                                    Dim rowArray() As DataRow = BookDataSet.HeaderTable.Select(CLS_BookConstants.FIELD_Code + "='" + newRow(CLS_BookConstants.FIELD_Code) + "'")

                                    If rowArray Is Nothing OrElse rowArray.Count < 1 Then
                                        BookDataSet.HeaderTable.Rows.Add(newRow)
                                    End If
                                Next
                            End With
                        End If
                    End If
                Else
                    ' Because the parameter is ByRef, the caller's variable now refers to the
                    ' built dataset. That dataset may be Nothing if the version was not
                    ' recognised.
                    BookDataSet = bookDSet
                End If

                ' True is returned on every path that does not throw, so the result does not
                ' indicate whether any rows were added.
                Return True
            End Function

        End Class

        ''' <summary>
        ''' Proveedores con interfaz simplificada para captura de proveedores nacionales.
        ''' </summary>
        Partial Public Class eSupplier
            Inherits CLS_SupplierBAL

            ''' <summary>
            ''' This name is passed to CLS_Template to find a previously saved view and is also
            ''' stored as the view's Description.
            ''' </summary>
            Public Const eSupplier_Guardata As String = "eSupplier_Guardata_View"
            Public Const SubsetCode As String = "eSupplier_Guardata_Subset"

#Region "Métodos"

            ''' <summary>
            ''' Loads the suppliers book and starts the view from the fields of that book's
            ''' template. If a view saved under eSupplier_Guardata already exists, its Id is reused.
            ''' Six fields are then placed in a single column and every other field is hidden, after
            ''' which the view is saved and its Id returned.
            ''' </summary>
            Public Function GetOrCreateeSupplier_GuardataView() As Integer
                Dim view As New CoreFoundation.eBook.BusinessLayer.CLS_View With {.ConnectionString = ConnectionString}
                ' GetBook is called with VALUE_BookCode_Suppliers. The book's Id and TemplateId
                ' are read directly afterwards, so that book must exist.
                Dim book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = (New CoreFoundation.eBook.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}).GetBook(CLS_BookConstants.VALUE_BookCode_Suppliers)

                With view
                    ' The parent template supplies the full field list. The view records this
                    ' template's Id as its ParentTemplate.
                    Dim ParentTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template(book.TemplateId)
                    Dim _template As New CoreFoundation.eBook.BusinessLayer.CLS_Template(eSupplier_Guardata)

                    .Description = eSupplier_Guardata
                    .Fields = ParentTemplate.Fields

                    .BookId = book.Id
                    .ParentTemplate = ParentTemplate.Id

                    ' A template Id above 0 means an earlier view was found, so its Id is copied
                    ' onto the view before Save. Otherwise the view keeps its initial Id.
                    If Not _template Is Nothing AndAlso _template.Id > 0 Then
                        .Id = _template.Id
                    End If

                    ' These are the only fields left visible. Any field whose name is not in this
                    ' array is hidden by the Else branch below.
                    Dim _Campos() As String =
                                {
                                    CLS_BookConstants.FIELD_Name,
                                    CLS_BookConstants.FIELD_TaxId,
                                    CLS_BookConstants.FIELD_Address,
                                    CLS_BookConstants.FIELD_ExternalNumber,
                                    CLS_BookConstants.FIELD_InternalNumber,
                                    CLS_BookConstants.FIELD_UseTaxId
                                }

                    ' Visible fields are stacked at X 5, with Y increasing by 20 from 5 to 105 and
                    ' TabIndex running 1 to 6 in the same order. For example, Address sits third,
                    ' at Y 45 with TabIndex 3.
                    For Each oField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In .Fields

                        If _Campos.Contains(oField.FieldName) Then
                            Select Case oField.FieldName
                                Case CLS_BookConstants.FIELD_Name
                                    oField.Coord_Y = 5
                                    oField.TabIndex = 1
                                    oField.Hide = False
                                Case CLS_BookConstants.FIELD_TaxId
                                    oField.Coord_Y = 25
                                    oField.TabIndex = 2
                                    oField.Hide = False
                                    ' TaxId is the only field given an explicit width. All other
                                    ' fields keep the width they had in the parent template.
                                    oField.Width = 112
                                Case CLS_BookConstants.FIELD_Address
                                    oField.Coord_Y = 45
                                    oField.TabIndex = 3
                                    oField.Hide = False
                                Case CLS_BookConstants.FIELD_ExternalNumber
                                    oField.Coord_Y = 65
                                    oField.TabIndex = 4
                                    oField.Hide = False
                                Case CLS_BookConstants.FIELD_InternalNumber
                                    oField.Coord_Y = 85
                                    oField.TabIndex = 5
                                    oField.Hide = False
                                Case CLS_BookConstants.FIELD_UseTaxId
                                    oField.Coord_Y = 105
                                    oField.TabIndex = 6
                                    oField.Hide = False
                            End Select

                            oField.Coord_X = 5

                            ' Name and TaxId are shown but cannot be edited in this view.
                            If oField.FieldName = CLS_BookConstants.FIELD_Name OrElse oField.FieldName = CLS_BookConstants.FIELD_TaxId Then
                                oField.Read_Only = True
                            End If
                        Else
                            ' Every field outside the six listed is hidden, so fields added to the
                            ' suppliers template later will also be hidden in this view.
                            oField.Hide = True
                        End If
                    Next

                    ' Save returns the stored Id, which is written back to the view and returned
                    ' to the caller, whether the view was newly created or an existing one was
                    ' reused.
                    view.Id = view.Save

                    Return view.Id
                End With
            End Function

#End Region 'Métodos

        End Class


    End Class

End Namespace
