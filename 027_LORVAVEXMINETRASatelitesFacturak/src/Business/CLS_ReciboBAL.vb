' Builds electronic book datasets of payroll (nomina) entries from an XML file paired with a CFDI
' Comprobante and a UUID. Each builder reads the nomina entity (or a list of them) for the file,
' then turns every deduction, perception, overtime and disability entry into one row of the
' dataset's HeaderTable. A helper fills the columns shared by the comprobante, and the loop then
' sets the movement type and the entry's own columns. All builders share FieldName for column
' names and bookConnectionString for each new dataset. Version 3.2 comprobantes go through
' SetRowFromEntity and version 2.2 through Write_RowS.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.Satelites.eComprobante.Data
Imports LORVAVEX.MINETRA.Satelites.eComprobante.Entity
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Transactions
Imports System.Xml.Serialization
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2

Namespace Business


    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' The value comes from the resource table and is kept as a constant beside the version and
        ''' book name; the builders below do not read it.
        ''' </summary>
        Public Const m_BookDescription As String = [Resource]._917039046
        Public Const m_Version As String = "4.1.5.8"
        ''' <summary>
        ''' BookName, the value actually passed to every CLS_BookDataset, returns a resource value
        ''' rather than this constant, so the two need not match.
        ''' </summary>
        Public Const m_BookName As String = "gRecibos"

        ''' <summary>
        ''' Held as Object and cast back to CLS_ReciboInfo.FieldNames in FieldName on each read, so
        ''' every column lookup in the builders pays that cast.
        ''' </summary>
        Private _fieldNames As Object = New CLS_ReciboInfo.FieldNames
        ''' <summary>
        ''' Created with the instance; ConnectionString reads and writes pass straight through to
        ''' it, so this DAL is where the connection string really lives.
        ''' </summary>
        Private db As New Data.CLS_ReciboDAL

#Region "Default elements and functionality."
        Private bookConnectionString As String
        ''' <summary>
        ''' Stored and returned unchanged by the Transaction property; the builders here create no
        ''' transaction of their own.
        ''' </summary>
        Private SqlTransaction As CLS_SqlCommandWithTransaction

        Public Property ConnectionString() As String
            Get
                ' No backing field of its own: the value is whatever db holds at the moment of the
                ' read.
                ConnectionString = db.ConnectionString
            End Get
            Set(ByVal Value As String)
                db.ConnectionString = Value
            End Set
        End Property

        Public Property Transaction() As CLS_SqlCommandWithTransaction
            Get
                Transaction = SqlTransaction
            End Get
            Set(ByVal value As CLS_SqlCommandWithTransaction)
                SqlTransaction = value
            End Set
        End Property

        ''' <summary>
        ''' bookConnectionString is the connection string handed to every CLS_BookDataset built here. It is set only
        ''' when the system connection string is non-empty, and stays Nothing otherwise. Setting
        ''' ConnectionString below changes db only, never bookConnectionString.
        ''' </summary>
        Public Sub New()
            If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then bookConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End Sub

        ''' <summary>
        ''' Every row write in the builders goes through this property, so a derived class that
        ''' overrides it changes the column names used for all four entry kinds at once.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName() As CLS_ReciboInfo.FieldNames
            Get
                Return CType(_fieldNames, CLS_ReciboInfo.FieldNames)
            End Get
        End Property

        ''' <summary>
        ''' Used as the first constructor argument of each CLS_BookDataset built below.
        ''' </summary>
        Public Overridable ReadOnly Property BookName() As String
            Get
                Return [Resource]._917052641
            End Get
        End Property
#End Region

        ''' <summary>
        ''' An auto-property separate from the private db field; setting it does not change db or
        ''' ConnectionString.
        ''' </summary>
        Public Property gReciboDAL As Data.CLS_ReciboDAL

        ''' <summary>
        ''' Returns the same nomina entity that GetNominaBookDataSet and GetNominaBookDataSet2_2
        ''' read, letting a caller inspect it without building a dataset.
        ''' </summary>
        Public Function GetNominaObject(ByVal FileName As String) As CFDLib.Entities.NominaEntity
            Return ObtenerNominaDeXml(FileName)
        End Function

#Region "Creacion de los libros electronicos"
        ''' <summary>
        ''' Produces one dataset whose HeaderTable holds one row per entry, in this order:
        ''' deductions, perceptions, overtime, disabilities. For example, 2 deductions, 3
        ''' perceptions, no overtime and 1 disability give 6 rows, the first two with the deduction
        ''' movement type. Comprobante and UUID are only passed on to SetRowFromEntity. Returns
        ''' Nothing when no row was added. Any failure leaves as a plain Exception that carries only
        ''' the original message, not its type or stack trace.
        ''' </summary>
        Public Function GetNominaBookDataSet(ByVal FileName As String, ByVal Comprobante As cfdv3_2.Comprobante, ByVal UUID As String) As CLS_BookDataset
            Try
                ' bookConnectionString is Nothing when the system connection string was empty at
                ' construction; the dataset receives it as is.
                Dim NominaBookDataSet As CLS_BookDataset = New CLS_BookDataset(BookName, [Resource]._917047189, Nothing, bookConnectionString)
                ' rowDetalle2 is used only for disability rows, but those rows still go into
                ' HeaderTable; all four kinds end in one table and differ only in TipoMovimiento
                ' and the columns they set.
                Dim rowHeader As DataRow, rowDetalle2 As DataRow
                'Creamos el objeto de nomina con el xml actual, a fin de leer sus fields
                Dim CurrentNominaObj As CFDLib.Entities.NominaEntity = ObtenerNominaDeXml(FileName)
                'Ahora si llenamos el libro electronico
                'DEDUCCIONES
                If CurrentNominaObj.DeduccionesEntity IsNot Nothing Then
                    ' Only the outer Deducciones object is tested for Nothing; the inner list must
                    ' exist, since Count on Nothing raises and leaves through the Catch.
                    If CurrentNominaObj.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                        For Each i As CFDLib.Entities.DeduccionEntity In CurrentNominaObj.DeduccionesEntity.DeduccionEntity
                            rowHeader = NominaBookDataSet.HeaderTable.NewRow
                            ' The row kept is the one SetRowFromEntity returns, built from a fresh
                            ' HeaderTable row so its columns match the table. Entry fields are
                            ' written after the helper, so they win over anything the helper put
                            ' in the same columns.
                            rowHeader = SetRowFromEntity(Comprobante, CurrentNominaObj, NominaBookDataSet.HeaderTable.NewRow, UUID)
                            ' TipoMovimiento is what later tells the four kinds of row apart,
                            ' since they share one table.
                            rowHeader(FieldName.TipoMovimiento) = [Resource]._917075314
                            ' Deduction and perception rows share this column; TipoMovimiento
                            ' decides which kind of type code it holds.
                            rowHeader(FieldName.TipoPercepcion_Deduccion) = i.TipoDeduccion
                            rowHeader(FieldName.Concepto) = i.Concepto
                            rowHeader(FieldName.Clave) = i.Clave
                            rowHeader(FieldName.ImporteExento) = i.ImporteExento
                            rowHeader(FieldName.ImporteGravado) = i.ImporteGravado
                            ' Every row any builder here creates is marked Procesado = 1.
                            rowHeader(FieldName.Procesado) = 1
                            ' A row becomes part of the table only when added here; a row that is
                            ' not added is discarded.
                            NominaBookDataSet.HeaderTable.Rows.Add(rowHeader)
                        Next
                    End If
                End If
                'PERCEPCIONES
                If CurrentNominaObj.PercepcionesEntity IsNot Nothing Then
                    ' The inner collection property is named PersepcionEntity; like deductions,
                    ' only the outer object is checked for Nothing.
                    If CurrentNominaObj.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                        For Each i As CFDLib.Entities.PercepcionEntity In CurrentNominaObj.PercepcionesEntity.PersepcionEntity
                            rowHeader = NominaBookDataSet.HeaderTable.NewRow
                            rowHeader = SetRowFromEntity(Comprobante, CurrentNominaObj, NominaBookDataSet.HeaderTable.NewRow, UUID)
                            rowHeader(FieldName.TipoMovimiento) = [Resource]._917075309
                            rowHeader(FieldName.TipoPercepcion_Deduccion) = i.TipoPercepcion
                            rowHeader(FieldName.Concepto) = i.Concepto
                            rowHeader(FieldName.Clave) = i.Clave
                            rowHeader(FieldName.ImporteExento) = i.ImporteExento
                            rowHeader(FieldName.ImporteGravado) = i.ImporteGravado
                            rowHeader(FieldName.Procesado) = 1
                            NominaBookDataSet.HeaderTable.Rows.Add(rowHeader)
                        Next
                    End If
                End If
                'Horas extra 
                If CurrentNominaObj.HorasExtraEntity IsNot Nothing Then
                    ' Overtime entries are a collection on the nomina entity itself, not nested
                    ' under a container object.
                    If CurrentNominaObj.HorasExtraEntity.Count > 0 Then
                        For Each i As CFDLib.Entities.HoraExtraEntity In CurrentNominaObj.HorasExtraEntity
                            rowHeader = NominaBookDataSet.HeaderTable.NewRow
                            rowHeader = SetRowFromEntity(Comprobante, CurrentNominaObj, NominaBookDataSet.HeaderTable.NewRow, UUID)
                            rowHeader(FieldName.TipoMovimiento) = [Resource]._917075274
                            ' Overtime rows do not set Concepto, Clave or the import columns, so
                            ' those keep whatever the helper or the column defaults left.
                            rowHeader(FieldName.DiasHorasExtra) = i.Dias
                            rowHeader(FieldName.HorasExtra) = i.HorasExtra
                            rowHeader(FieldName.ImportePagadoHorasExtra) = i.ImportePagado
                            rowHeader(FieldName.TipoHorasExtra) = i.TipoHoras
                            rowHeader(FieldName.Procesado) = 1
                            NominaBookDataSet.HeaderTable.Rows.Add(rowHeader)
                        Next
                    End If
                End If
                'Incapacidades
                If CurrentNominaObj.IncapacidadEntity IsNot Nothing Then
                    ' Disability rows set their own three columns and leave the deduction,
                    ' perception and overtime columns as the helper left them.
                    If CurrentNominaObj.IncapacidadEntity.Count > 0 Then
                        For Each i As CFDLib.Entities.IncapacidadEntity In CurrentNominaObj.IncapacidadEntity
                            rowDetalle2 = NominaBookDataSet.HeaderTable.NewRow
                            rowDetalle2 = SetRowFromEntity(Comprobante, CurrentNominaObj, NominaBookDataSet.HeaderTable.NewRow, UUID)
                            rowDetalle2(FieldName.TipoMovimiento) = [Resource]._917075266
                            rowDetalle2(FieldName.DescuentoIncapacidad) = i.Descuento
                            rowDetalle2(FieldName.DiasIncapacidad) = i.DiasIncapacidad
                            rowDetalle2(FieldName.TipoIncapacidad) = i.TipoIncapacidad
                            rowDetalle2(FieldName.Procesado) = 1
                            NominaBookDataSet.HeaderTable.Rows.Add(rowDetalle2)
                        Next
                    End If
                End If
                ' The dataset was created with New above, so it is not Nothing here; the row count
                ' is the test that decides the result.
                If NominaBookDataSet IsNot Nothing Then
                    If NominaBookDataSet.HeaderTable.Rows.Count > 0 Then
                        Return NominaBookDataSet
                    End If
                End If
                ' Reached when the file had no entries of any of the four kinds, so callers must
                ' handle a Nothing result.
                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Takes the list of nomina entities from CreateNominaObject_List(FileName, Comprobante)
        ''' and builds one dataset per entity with the same row rules as GetNominaBookDataSet. Every
        ''' row of every dataset gets the same Comprobante and UUID. Datasets with no rows are left
        ''' out, so with 3 entities where the second has no entries the list holds 2. The result is
        ''' an empty list rather than Nothing when nothing qualifies.
        ''' </summary>
        Public Function GetNominaBookDataSet_List(ByVal FileName As String, ByVal Comprobante As cfdv3_2.Comprobante, ByVal UUID As String) As List(Of CLS_BookDataset)
            Try
                Dim NominaBookDataSet_List As List(Of CLS_BookDataset) = New List(Of CLS_BookDataset)
                'Creamos el objeto de nomina con el xml actual, a fin de leer sus fields

                Dim CurrentNominaObjList As List(Of CFDLib.Entities.NominaEntity) = CreateNominaObject_List(FileName, Comprobante)
                'Ahora si llenamos el libro electronico
                For Each CurrentNominaObj As CFDLib.Entities.NominaEntity In CurrentNominaObjList
                    ' A new dataset for each entity keeps rows of different nomina entities in
                    ' separate datasets.
                    Dim NominaBookDataSet As CLS_BookDataset = New CLS_BookDataset(BookName, [Resource]._917047189, Nothing, bookConnectionString)
                    Dim rowHeader As DataRow, rowDetalle2 As DataRow
                    'DEDUCCIONES
                    If CurrentNominaObj.DeduccionesEntity IsNot Nothing Then
                        If CurrentNominaObj.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                            For Each i As CFDLib.Entities.DeduccionEntity In CurrentNominaObj.DeduccionesEntity.DeduccionEntity
                                rowHeader = NominaBookDataSet.HeaderTable.NewRow
                                ' Same order as the single-dataset builder: helper first, then
                                ' entry fields written over it.
                                rowHeader = SetRowFromEntity(Comprobante, CurrentNominaObj, NominaBookDataSet.HeaderTable.NewRow, UUID)
                                rowHeader(FieldName.TipoMovimiento) = [Resource]._917075314
                                rowHeader(FieldName.TipoPercepcion_Deduccion) = i.TipoDeduccion
                                rowHeader(FieldName.Concepto) = i.Concepto
                                rowHeader(FieldName.Clave) = i.Clave
                                rowHeader(FieldName.ImporteExento) = i.ImporteExento
                                rowHeader(FieldName.ImporteGravado) = i.ImporteGravado
                                rowHeader(FieldName.Procesado) = 1
                                NominaBookDataSet.HeaderTable.Rows.Add(rowHeader)
                            Next
                        End If
                    End If
                    'PERCEPCIONES
                    If CurrentNominaObj.PercepcionesEntity IsNot Nothing Then
                        If CurrentNominaObj.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                            For Each i As CFDLib.Entities.PercepcionEntity In CurrentNominaObj.PercepcionesEntity.PersepcionEntity
                                rowHeader = NominaBookDataSet.HeaderTable.NewRow
                                rowHeader = SetRowFromEntity(Comprobante, CurrentNominaObj, NominaBookDataSet.HeaderTable.NewRow, UUID)
                                rowHeader(FieldName.TipoMovimiento) = [Resource]._917075309
                                rowHeader(FieldName.TipoPercepcion_Deduccion) = i.TipoPercepcion
                                rowHeader(FieldName.Concepto) = i.Concepto
                                rowHeader(FieldName.Clave) = i.Clave
                                rowHeader(FieldName.ImporteExento) = i.ImporteExento
                                rowHeader(FieldName.ImporteGravado) = i.ImporteGravado
                                rowHeader(FieldName.Procesado) = 1
                                NominaBookDataSet.HeaderTable.Rows.Add(rowHeader)
                            Next
                        End If
                    End If
                    'Horas extra 
                    If CurrentNominaObj.HorasExtraEntity IsNot Nothing Then
                        ' An overtime collection that exists but is empty adds no rows for this
                        ' entity.
                        If CurrentNominaObj.HorasExtraEntity.Count > 0 Then
                            For Each i As CFDLib.Entities.HoraExtraEntity In CurrentNominaObj.HorasExtraEntity
                                rowHeader = NominaBookDataSet.HeaderTable.NewRow
                                rowHeader = SetRowFromEntity(Comprobante, CurrentNominaObj, NominaBookDataSet.HeaderTable.NewRow, UUID)
                                rowHeader(FieldName.TipoMovimiento) = [Resource]._917075274
                                rowHeader(FieldName.DiasHorasExtra) = i.Dias
                                rowHeader(FieldName.HorasExtra) = i.HorasExtra
                                rowHeader(FieldName.ImportePagadoHorasExtra) = i.ImportePagado
                                rowHeader(FieldName.TipoHorasExtra) = i.TipoHoras
                                rowHeader(FieldName.Procesado) = 1
                                NominaBookDataSet.HeaderTable.Rows.Add(rowHeader)
                            Next
                        End If
                    End If
                    'Incapacidades
                    If CurrentNominaObj.IncapacidadEntity IsNot Nothing Then
                        If CurrentNominaObj.IncapacidadEntity.Count > 0 Then
                            For Each i As CFDLib.Entities.IncapacidadEntity In CurrentNominaObj.IncapacidadEntity
                                rowDetalle2 = NominaBookDataSet.HeaderTable.NewRow
                                rowDetalle2 = SetRowFromEntity(Comprobante, CurrentNominaObj, NominaBookDataSet.HeaderTable.NewRow, UUID)
                                rowDetalle2(FieldName.TipoMovimiento) = [Resource]._917075266
                                rowDetalle2(FieldName.DescuentoIncapacidad) = i.Descuento
                                rowDetalle2(FieldName.DiasIncapacidad) = i.DiasIncapacidad
                                rowDetalle2(FieldName.TipoIncapacidad) = i.TipoIncapacidad
                                rowDetalle2(FieldName.Procesado) = 1
                                NominaBookDataSet.HeaderTable.Rows.Add(rowDetalle2)
                            Next
                        End If
                    End If
                    ' Only datasets that gained at least one row are added to the result list.
                    If NominaBookDataSet IsNot Nothing Then
                        If NominaBookDataSet.HeaderTable.Rows.Count > 0 Then
                            NominaBookDataSet_List.Add(NominaBookDataSet)
                        End If
                    End If
                Next
                ' Unlike the single-dataset builders, this one never returns Nothing on success.
                Return NominaBookDataSet_List
            Catch ex As Exception
                ' As in the other builders, only the message of the original exception is carried
                ' on.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same four-pass row building as GetNominaBookDataSet, but for a version 2.2 Comprobante,
        ''' whose shared columns are filled by Write_RowS. The nomina entity is still read from
        ''' FileName by ObtenerNominaDeXml, not from the comprobante.
        ''' </summary>
        Public Function GetNominaBookDataSet2_2(ByVal FileName As String, ByVal Comprobante As cfdv2_2.Comprobante, ByVal UUID As String) As CLS_BookDataset
            Try
                Dim NominaBookDataSet As CLS_BookDataset = New CLS_BookDataset(BookName, [Resource]._917047189, Nothing, bookConnectionString)
                Dim rowHeader As DataRow, rowDetalle2 As DataRow
                'Creamos el objeto de nomina con el xml actual, a fin de leer sus fields
                Dim CurrentNominaObj As CFDLib.Entities.NominaEntity = ObtenerNominaDeXml(FileName)
                'Ahora si llenamos el libro electronico
                'DEDUCCIONES
                If CurrentNominaObj.DeduccionesEntity IsNot Nothing Then
                    If CurrentNominaObj.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                        For Each i As CFDLib.Entities.DeduccionEntity In CurrentNominaObj.DeduccionesEntity.DeduccionEntity
                            rowHeader = NominaBookDataSet.HeaderTable.NewRow
                            ' Write_RowS takes the place of SetRowFromEntity because it accepts
                            ' the cfdv2_2 comprobante type; the entry fields set afterwards are
                            ' the same as in the 3.2 builder.
                            rowHeader = Write_RowS(Comprobante, CurrentNominaObj, NominaBookDataSet.HeaderTable.NewRow, UUID)
                            rowHeader(FieldName.TipoMovimiento) = [Resource]._917075314
                            rowHeader(FieldName.TipoPercepcion_Deduccion) = i.TipoDeduccion
                            rowHeader(FieldName.Concepto) = i.Concepto
                            rowHeader(FieldName.Clave) = i.Clave
                            rowHeader(FieldName.ImporteExento) = i.ImporteExento
                            rowHeader(FieldName.ImporteGravado) = i.ImporteGravado
                            rowHeader(FieldName.Procesado) = 1
                            NominaBookDataSet.HeaderTable.Rows.Add(rowHeader)
                        Next
                    End If
                End If
                'PERCEPCIONES
                If CurrentNominaObj.PercepcionesEntity IsNot Nothing Then
                    If CurrentNominaObj.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                        For Each i As CFDLib.Entities.PercepcionEntity In CurrentNominaObj.PercepcionesEntity.PersepcionEntity
                            rowHeader = NominaBookDataSet.HeaderTable.NewRow
                            rowHeader = Write_RowS(Comprobante, CurrentNominaObj, NominaBookDataSet.HeaderTable.NewRow, UUID)
                            rowHeader(FieldName.TipoMovimiento) = [Resource]._917075309
                            rowHeader(FieldName.TipoPercepcion_Deduccion) = i.TipoPercepcion
                            rowHeader(FieldName.Concepto) = i.Concepto
                            rowHeader(FieldName.Clave) = i.Clave
                            rowHeader(FieldName.ImporteExento) = i.ImporteExento
                            rowHeader(FieldName.ImporteGravado) = i.ImporteGravado
                            rowHeader(FieldName.Procesado) = 1
                            NominaBookDataSet.HeaderTable.Rows.Add(rowHeader)
                        Next
                    End If
                End If
                'Horas extra 
                If CurrentNominaObj.HorasExtraEntity IsNot Nothing Then
                    If CurrentNominaObj.HorasExtraEntity.Count > 0 Then
                        For Each i As CFDLib.Entities.HoraExtraEntity In CurrentNominaObj.HorasExtraEntity
                            rowHeader = NominaBookDataSet.HeaderTable.NewRow
                            rowHeader = Write_RowS(Comprobante, CurrentNominaObj, NominaBookDataSet.HeaderTable.NewRow, UUID)
                            rowHeader(FieldName.TipoMovimiento) = [Resource]._917075274
                            rowHeader(FieldName.DiasHorasExtra) = i.Dias
                            rowHeader(FieldName.HorasExtra) = i.HorasExtra
                            rowHeader(FieldName.ImportePagadoHorasExtra) = i.ImportePagado
                            rowHeader(FieldName.TipoHorasExtra) = i.TipoHoras
                            rowHeader(FieldName.Procesado) = 1
                            NominaBookDataSet.HeaderTable.Rows.Add(rowHeader)
                        Next
                    End If
                End If
                'Incapacidades
                If CurrentNominaObj.IncapacidadEntity IsNot Nothing Then
                    If CurrentNominaObj.IncapacidadEntity.Count > 0 Then
                        For Each i As CFDLib.Entities.IncapacidadEntity In CurrentNominaObj.IncapacidadEntity
                            rowDetalle2 = NominaBookDataSet.HeaderTable.NewRow
                            ' Disability rows take their shared columns from Write_RowS too, so
                            ' all rows of a 2.2 dataset are filled by the same helper.
                            rowDetalle2 = Write_RowS(Comprobante, CurrentNominaObj, NominaBookDataSet.HeaderTable.NewRow, UUID)
                            rowDetalle2(FieldName.TipoMovimiento) = [Resource]._917075266
                            rowDetalle2(FieldName.DescuentoIncapacidad) = i.Descuento
                            rowDetalle2(FieldName.DiasIncapacidad) = i.DiasIncapacidad
                            rowDetalle2(FieldName.TipoIncapacidad) = i.TipoIncapacidad
                            rowDetalle2(FieldName.Procesado) = 1
                            NominaBookDataSet.HeaderTable.Rows.Add(rowDetalle2)
                        Next
                    End If
                End If
                ' As in the 3.2 builder, the dataset is returned only when at least one of the
                ' four passes added a row.
                If NominaBookDataSet IsNot Nothing Then
                    If NominaBookDataSet.HeaderTable.Rows.Count > 0 Then
                        Return NominaBookDataSet
                    End If
                End If
                ' Callers get Nothing, not an empty dataset, when the file holds no entries.
                Return Nothing
            Catch ex As Exception
                ' The rethrow keeps only the message, so the original exception type is not
                ' available to callers.
                Throw New Exception(ex.Message)
            End Try
        End Function
#End Region

    End Class
End Namespace
