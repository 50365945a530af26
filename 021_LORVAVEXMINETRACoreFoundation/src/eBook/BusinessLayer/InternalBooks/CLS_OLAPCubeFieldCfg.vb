' Defines the internal book for OLAP cube field configuration: its fixed name, description and
' version, data access, and the screen template. Reads and writes go to the DataLayer class of the
' same name, and saving always runs validation first. Save calls Validate_Save, which throws on
' the first rule broken, then either inserts or updates and returns the record's Id. Errors are
' written to the console and rethrown as a new Exception whose text carries the original message.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_OLAPCubeFieldCfg : Inherits CLS_InternalBook : Implements IInternalBook
    
        ''' <summary>
        ''' These constants hold the same literals that BookName and BookDescription return, but the
        ''' properties do not read them, so a rename must change both places.
        ''' </summary>
        Public Const m_BookName As String = "eOLAPCubeField_Sist"
        Public Const m_BookDescription As String = "Campos del Cubo de Datos"
        ''' <summary>
        ''' Matches the True returned by FixedHeaderTable; the two are likewise kept in step by
        ''' hand.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True


        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return "eOLAPCubeField_Sist"
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return "Campos del Cubo de Datos"
            End Get
        End Property

        ''' <summary>
        ''' Only forwards to the data layer; what comes back for an unknown Id depends on that
        ''' layer.
        ''' </summary>
        Public Shared Function GetEntityObject(Id As Integer) As CLS_OLAPCubeFieldsCfgInfo
            Return DataLayer.InternalBooks.CLS_OLAPCubeFieldCfg.GetEntityObject(Id)
        End Function
        ''' <summary>
        ''' Returns the saved Id. A Nothing argument skips every branch, so the function ends
        ''' without a Return and yields the Int32 default 0. For any other argument, Validate_Save
        ''' either returns True or throws, so the call either returns an Id or raises.
        ''' </summary>
        Public Shared Function Save(FieldCfg As CLS_OLAPCubeFieldsCfgInfo) As Int32

            Try
                If FieldCfg IsNot Nothing Then
                    With FieldCfg
                        If Validate_Save(FieldCfg) Then
                            ' An Id equal to Nothing marks a new record. Insert's returned key is
                            ' written back onto the object, so the caller's instance and the
                            ' return value both carry it. Otherwise the existing row is updated.
                            If .Id = Nothing Then
                                .Id = DataLayer.InternalBooks.CLS_OLAPCubeFieldCfg.Insert(FieldCfg)
                            Else
                                DataLayer.InternalBooks.CLS_OLAPCubeFieldCfg.Update(FieldCfg)
                            End If
                            Return .Id
                        End If
                    End With
                End If
            Catch ex As Exception
                ' Validation failures also pass through this handler, so their text gets two
                ' prefixes. For example, an empty Caption ends as "Ha ocurrido una excepción al
                ' ejecutar SAVE eOLAPCubeField_Sist Ha ocurrido una excepción al validar SAVE
                ' eOLAPCubeField_Sist El Caption no debe ser vacio".
                Dim ExceptionMessage As String = String.Format("Ha ocurrido una excepción al ejecutar SAVE eOLAPCubeField_Sist {0}", ex.Message)
                Console.WriteLine(ExceptionMessage)
                Throw New Exception(ExceptionMessage)
            End Try

        End Function

        ''' <summary>
        ''' Checks run in a fixed order: Caption, then FieldName, then OLAPCubeId. Only the first
        ''' failing rule is reported. The function never returns False. A Nothing argument passes as
        ''' True, though Save already filters that case out.
        ''' </summary>
        Private Shared Function Validate_Save(FieldCfgObj As CLS_OLAPCubeFieldsCfgInfo) As Boolean
            Try
                If FieldCfgObj IsNot Nothing Then
                    With FieldCfgObj
                        If String.IsNullOrEmpty(.Caption) Then
                            Throw New Exception("El Caption no debe ser vacio")
                        ElseIf String.IsNullOrEmpty(.FieldName) Then
                            Throw New Exception("El nombre del campo no debe estar vacio")
                        ElseIf (.OLAPCubeId <= 0) Then
                            Throw New Exception("El campo no esta relacionado con cubo")
                        End If
                    End With
                End If
                Return True
            Catch ex As Exception
                Dim ExceptionMessage As String = String.Format("Ha ocurrido una excepción al validar SAVE eOLAPCubeField_Sist {0}", ex.Message)
                Console.WriteLine(ExceptionMessage)
                Throw New Exception(ExceptionMessage)
            End Try

        End Function


        ''' <summary>
        ''' Unlike Save and GetEntityObject, this is an instance method. The data layer alone
        ''' decides how the properties of the probe object filter the result.
        ''' </summary>
        Public Function FindBy(FieldCfgInfo As CLS_OLAPCubeFieldsCfgInfo) As List(Of CLS_OLAPCubeFieldsCfgInfo)
            Return DataLayer.InternalBooks.CLS_OLAPCubeFieldCfg.FindBy(FieldCfgInfo)
        End Function

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return "1.0.0.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Builds seven fields, all at Coord_X 5 and in section "E". Coord_Y steps by 20, from 5 to
        ''' 125. TabIndex runs 0, 4, 12, 16, 20, 24, 28, skipping 8. MsCaption is the only editable
        ''' field, and dFechaInicial is the only optional one.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' Used only as the prefix of the error line written in the Catch block.
            Const _LogMetodo As String = CLS_Constantes.Log_Metodo_New

            Try

                Dim lTemplate As New CLS_Template_Field_Collection

                ' Each field gets its own new instance before Add, so no two template entries
                ' share an object.
                Dim lTemplate_Fields As New CLS_Template_Fields

                With lTemplate_Fields
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Caption del Campo del Cubo de Datos"
                    ' This is the only field with no Length set, so it keeps whatever default
                    ' CLS_Template_Fields gives.
                    .FieldName = "MsCaption"
                    .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Constantes.FieldTypeString
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    lTemplate.Add(lTemplate_Fields)
                End With

                ' The local variable names in this method do not describe their fields; the
                ' FieldName assigned inside each block is what identifies the entry.
                Dim l_NumeroFicha As New CLS_Template_Fields()
                With l_NumeroFicha
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Field Name del campo del Cubo de Datos"
                    .FieldName = "MsFieldName"
                    .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Constantes.FieldTypeString
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 4
                    lTemplate.Add(l_NumeroFicha)
                End With

                Dim lFecha_Inicial As New CLS_Template_Fields

                With lFecha_Inicial
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Fecha Inicial"
                    .FieldName = "dFechaInicial"
                    .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Constantes.FieldTypeDate
                    .isMandatory = False
                    .Length = 50
                    ' Letter is an empty string on three fields and a named value on the rest; the
                    ' consumer of the template decides what it means.
                    .Letter = "bData"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 12
                    lTemplate.Add(lFecha_Inicial)
                End With

                Dim l_dFechaFinal As New CLS_Template_Fields

                With l_dFechaFinal
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Fecha Final"
                    .FieldName = "dFechaFinal"
                    .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Constantes.FieldTypeDate
                    .isMandatory = True
                    .Length = 50
                    .Letter = "bCatTxt"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 16
                    lTemplate.Add(l_dFechaFinal)
                End With

                Dim lFecha_Emission As New CLS_Template_Fields

                With lFecha_Emission
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Fecha Emision"
                    .FieldName = "dFecha_Emission"
                    .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Constantes.FieldTypeString
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 20
                    lTemplate.Add(lFecha_Emission)
                End With

                Dim lDecode As New CLS_Template_Fields

                With lDecode
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Decodificacion Descripcion"
                    .FieldName = "MsDecode"
                    .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Constantes.FieldTypeString
                    .isMandatory = True
                    .Length = 50
                    .Letter = "bCatTxt"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 24
                    lTemplate.Add(lDecode)
                End With

                Dim lCodigoMoneda As New CLS_Template_Fields

                With lCodigoMoneda
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Codigo Moneda"
                    .FieldName = "MsCodigoMoneda"
                    .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Constantes.FieldTypeString
                    .isMandatory = True
                    .Length = 50
                    .Letter = "bCatTxt"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 28
                    lTemplate.Add(lCodigoMoneda)
                End With

                ' The collection is rebuilt on every call, so callers may change the returned
                ' template without affecting later calls.
                Return lTemplate
            Catch ex As Exception
                ' The message is written before rethrowing, so a caller that also logs will show
                ' the error twice.
                Console.WriteLine(String.Format(_LogMetodo + " Error: {0}", ex.Message))
                Throw ex
            End Try
        End Function
    End Class
End Namespace
