' Configures matriculas by series. Each lookup, insert, update and folio call is forwarded
' unchanged to one CLS_MatriculaDal instance, and the connection string lives only on that
' instance. Records can be fetched by numeric id, by series text or from a DataRow, and the folio
' calls are all keyed by series. GetTemplateFieldStruct builds the three field descriptors of the
' book's template and has no catch, so errors reach the caller untouched.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_MatriculaBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Reads and writes the connection string held by _DAL, so no separate copy exists on this
        ''' object.
        ''' </summary>
        Public Property ConnectionString As String Implements IInternalBook.ConnectionString
            Get
                Return _DAL.ConnectionString
            End Get
            Set(value As String)
                _DAL.ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Three overloads chosen by argument type (an Integer id, a series String or a DataRow),
        ''' each handed unchanged to the matching DAL overload.
        ''' </summary>
        Public Function GetMatriculas(Id As Integer) As CLS_MatriculaInfo
            Return _DAL.GetMatriculas(Id)
        End Function
        Public Function GetMatriculas(serie As String) As CLS_MatriculaInfo
            Return _DAL.GetMatriculas(serie)
        End Function

        Public Function GetMatriculas(Row As System.Data.DataRow) As CLS_MatriculaInfo
            Return _DAL.GetMatriculas(Row)
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return _DAL.GetSimpleHelpTable()
        End Function

        Public Function Insert(MatriculaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_MatriculaInfo) As Integer
            Return _DAL.Insert(MatriculaInfo)
        End Function

        Public Function Update(MatriculaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_MatriculaInfo) As Integer
            Return _DAL.Update(MatriculaInfo)
        End Function

        ''' <summary>
        ''' UpdateFol, DescuentaFolio and GetFolio each pass the series to the DAL method of the
        ''' same name and return its integer unchanged; no checks or arithmetic are done here.
        ''' </summary>
        Public Function UpdateFol(Serie As String) As Integer
            Return _DAL.UpdateFol(Serie)
        End Function
        Public Function DescuentaFolio(Serie As String) As Integer
            Return _DAL.DescuentaFolio(Serie)
        End Function

        Public Function GetFolio(Serie As String) As Integer
            Return _DAL.GetFolio(Serie)
        End Function

        ''' <summary>
        ''' Declared after the methods that use it, but VB runs field initializers while the object
        ''' is constructed, before any method can be called, so each of those calls sees this
        ''' instance.
        ''' </summary>
        Private _DAL As CLS_MatriculaDal = New CLS_MatriculaDal

        Public Const m_BookName As String = "iMatriculaConfig"

        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return CLS_MatriculaBAL.m_BookName
            End Get
        End Property
        Public Const m_BookDescription As String = "Configuracion de matriculas"
        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return CLS_MatriculaBAL.m_BookDescription
            End Get
        End Property
        ''' <summary>
        ''' Backs the Version property; as a Const it is compiled into any code that references it.
        ''' </summary>
        Public Const m_Version As String = "4.0.4.2"
        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return CLS_MatriculaBAL.m_Version
            End Get
        End Property

#Region "Template Structure"
        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return CLS_MatriculaBAL.m_FixedTableName
            End Get
        End Property

        Public Const m_FixedTableName As Boolean = True
        ''' <summary>
        ''' Builds a new collection per call with three fields in the Coord_X 5 column. They sit at
        ''' Coord_Y 5, 25 and 45, with BaseField 1, 2 and 3 and TabIndex 0, 5 and 15.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim lCollection As New CLS_Template_Field_Collection


            Dim lFields As New CLS_Template_Fields
            'Header
            With lFields
                .BaseField = 1
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Serie"
                .FieldName = "Serie"
                .FieldType = m_FDString
                .isMandatory = True
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            lCollection.Add(lFields)


            lFields = New CLS_Template_Fields
            'Header
            With lFields
                .BaseField = 2
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Nombre del reporte"
                .FieldName = "ReportName"
                .FieldType = m_FDString
                .isMandatory = True
                .Letter = ""
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
            End With
            lCollection.Add(lFields)

            lFields = New CLS_Template_Fields
            'Header
            With lFields
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Folio Inicial"
                .FieldName = "FolioIni"
                .FieldType = m_FDInteger
                .isMandatory = True
                .Letter = "C"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
            End With
            lCollection.Add(lFields)

            Return lCollection
        End Function
#End Region


    End Class
End Namespace
