' Maintains the tab records of an integrator as an internal book. Every lookup, save and report
' call is forwarded to one CLS_IntegradorPestanasDAL instance held per object. The connection
' string is read from and written to that same instance, so a value set through ConnectionString
' is the one those calls carry. Save picks insert or update from the record's Id and rewraps any
' failure in a new exception. GetTemplateFieldStruct separately builds the fixed list of field
' descriptors for this book's template, laid out in a single column.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks


Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_IntegradorPestanasBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Public constant, so the book name can be read without an instance; BookName returns this
        ''' same value.
        ''' </summary>
        Public Const m_BookName As String = "iIntegradorPestanas"


        ''' <summary>
        ''' Created with the object and never replaced, so every call below and the ConnectionString
        ''' property act on this one DAL; two BAL objects do not share a connection string.
        ''' </summary>
        Private _DAL As CLS_IntegradorPestanasDAL = New CLS_IntegradorPestanasDAL


        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return CLS_IntegradorPestanasBAL.m_BookName
            End Get
        End Property
        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return CLS_IntegradorPestanasBAL.m_BookDescription
            End Get
        End Property

        ''' <summary>
        ''' Pass-through with no copy kept here, so reading it returns whatever the DAL currently
        ''' holds.
        ''' </summary>
        Public Property ConnectionString As String Implements IInternalBook.ConnectionString
            Get
                Return _DAL.ConnectionString
            End Get
            Set(value As String)
                _DAL.ConnectionString = value
            End Set
        End Property

        Public Function GetEntityObject(Id As Integer) As CLS_IntegradorPestanasInfo
            Return _DAL.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Passes the integrator id and tab name to the DAL and returns the integer it resolves for
        ''' that pair; the result when no tab matches is decided by the DAL.
        ''' </summary>
        Public Function GetTabId_ByIntregadorIdAndTabName(idIntegrador As Integer, PageName As String) As Integer
            Return _DAL.GetTabId_ByIntregadorIdAndTabName(idIntegrador, PageName)
        End Function

        ''' <summary>
        ''' Returns whatever integer the DAL's Insert or Update returns for the record.
        ''' </summary>
        Public Function Save(Additional As CLS_IntegradorPestanasInfo) As Integer
            Try
                ' A Nothing argument throws here, but that exception is caught below and replaced,
                ' so callers see this text wrapped in the "[Update] Exception:" message rather
                ' than this exception itself.
                If Not Additional Is Nothing Then
                    ' Id 0 marks a record not yet stored: Id 0 goes to Insert, while any other
                    ' value, for example 7 or even -1, goes to Update.
                    If Additional.Id = 0 Then
                        Return (_DAL.Insert(Additional))
                    Else
                        Return (_DAL.Update(Additional))
                    End If
                Else
                    Throw New Exception("El objeto por guardar no debe ser <Null>")
                End If
            Catch ex As Exception
                Dim lMessage As String = String.Format("[Update] Exception: {0}", ex.Message)
                Console.WriteLine(lMessage)
                Throw New Exception(lMessage)
            End Try
        End Function
        ''' <summary>
        ''' Passes the given object straight to the DAL as the search criteria; how its properties
        ''' are matched is decided there.
        ''' </summary>
        Public Function FindBy(Additional As CLS_IntegradorPestanasInfo) As List(Of CLS_IntegradorPestanasInfo)
            Return _DAL.FindBy(Additional)
        End Function
        Public Function GetSimpleReport() As DataTable
            Return _DAL.GetSimpleReport()
        End Function
        ''' <summary>
        ''' Same kind of report as GetSimpleReport, with the DAL narrowing it by the given
        ''' configuration id.
        ''' </summary>
        Public Function GetSimpleReportByIdConfig(idConfig As Integer) As DataTable
            Return _DAL.GetSimpleReportByIdConfig(idConfig)
        End Function


        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return "4.0.3.9"
            End Get
        End Property

        ''' <summary>
        ''' Reports m_FixedTableName, which is fixed at True for this book.
        ''' </summary>
        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return CLS_IntegradorPestanasBAL.m_FixedTableName
            End Get
        End Property

        Public Const m_BookDescription As String = "Pestañas del Integrador"
#Region "Template Structure"
        Public Const m_FixedTableName As Boolean = True
        ''' <summary>
        ''' Builds a new collection on each call, adding nine field descriptors in display order.
        ''' All sit at Coord_X 5, with Coord_Y rising by 20 from 5 to 165 and TabIndex rising by 5
        ''' from 0 to 40. A field added after Estatus would take Coord_Y 185 and TabIndex 45 to keep
        ''' the pattern. BaseField is set only on the first four, as 1, 2, 0 and 3; later fields
        ''' keep the default.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim lCollection As CLS_Template_Field_Collection = Nothing
            Try
                lCollection = New CLS_Template_Field_Collection
                Dim lFields As New CLS_Template_Fields
                'Header
                With lFields
                    .BaseField = 1
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Nombre de la pestaña"
                    .Documentation = "Nombre de la pestaña"
                    .FieldName = "PageName"
                    .FieldType = m_FDString
                    .isMandatory = True
                    .Length = 50
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                End With
                lCollection.Add(lFields)

                lFields = New CLS_Template_Fields
                With lFields
                    .BaseField = 2
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Integrador al que pertenece"
                    .Documentation = "Integrador al que pertenece"
                    .FieldName = "IntegradorId"
                    .FieldType = m_FDInteger
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 5
                End With
                lCollection.Add(lFields)

                lFields = New CLS_Template_Fields
                With lFields
                    .BaseField = 0
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Customización de la pestaña"
                    .Documentation = "Customización de la pestaña"
                    .FieldName = "TabCustomization"
                    .FieldType = m_FDString
                    .isMandatory = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 10
                    ' Only this field sets a Width, and its Length of 500 is ten times the 50 used
                    ' by the other fields.
                    .Width = 300
                End With
                lCollection.Add(lFields)

                lFields = New CLS_Template_Fields
                With lFields
                    .BaseField = 3
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Tipo de pestaña"
                    .Documentation = "Tipo de pestaña"
                    .FieldName = "TabType"
                    .FieldType = m_FDString
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                End With
                lCollection.Add(lFields)

                lFields = New CLS_Template_Fields
                With lFields
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Orden"
                    .Documentation = "Orden en el que se mostraran las pestañas"
                    .FieldName = "TabOrder"
                    .FieldType = m_FDInteger
                    .isMandatory = True
                    .Length = 50
                    .Letter = "O"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                End With
                lCollection.Add(lFields)

                lFields = New CLS_Template_Fields
                With lFields
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Inc. Serie"
                    .Documentation = "Inc. Serie"
                    .FieldName = "IncSerie"
                    .FieldType = m_FDInteger
                    .isMandatory = True
                    .Length = 50
                    .Letter = "C"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 25
                End With
                lCollection.Add(lFields)

                lFields = New CLS_Template_Fields
                With lFields
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Serie"
                    .Documentation = "Serie"
                    .FieldName = "ConsecutiveSerie"
                    .FieldType = m_FDInteger
                    .isMandatory = True
                    .Length = 50
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 30
                End With
                lCollection.Add(lFields)

                lFields = New CLS_Template_Fields
                With lFields
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "IdMats Auto"
                    .Documentation = "IdMats Auto"
                    .FieldName = "IdMatsAuto"
                    .FieldType = m_FDInteger
                    .isMandatory = True
                    .Length = 50
                    .Letter = "S"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 35
                End With
                lCollection.Add(lFields)

                lFields = New CLS_Template_Fields
                With lFields
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Estatus"
                    .Documentation = "Estatus"
                    .FieldName = "Estatus"
                    .FieldType = m_FDString
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 40
                End With
                lCollection.Add(lFields)


            Catch ex As Exception
                Console.WriteLine(String.Format("[GetTemplateFieldStruct] Exception: {0}", ex.Message))
                Throw ex
            End Try
            Return lCollection
        End Function
#End Region
#Region "MOVIMIENTOS HISTORICOS"
#End Region
    End Class
End Namespace
