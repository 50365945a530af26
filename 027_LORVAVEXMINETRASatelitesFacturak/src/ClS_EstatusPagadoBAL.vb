' Wraps one payment-status data-access object. Insert, update, row conversion, default
' installation and lookups are passed straight to it, so its connection string, set through
' ConnectionString, is what every such call uses. GetEstatusPagadoBookStructure works apart from
' it: it assembles in memory a book description, two header fields and a template, and returns
' them bundled with the caller's assembly name.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer


''' <summary>
''' Capa de Negocios de ClS_EstatusPagado
''' </summary>
''' <summary>
''' Business layer for payment statuses. Every member forwards to the one ClS_EstatusPagadoDAL
''' created in the constructor, so state such as the connection string lives on that object.
''' </summary>
Public Class ClS_EstatusPagadoBAL

    ''' <summary>
    ''' Created once in the constructor and shared by every forwarding member, so anything set on
    ''' it, such as the connection string, lasts for this instance's lifetime.
    ''' </summary>
    Dim gg As ClS_EstatusPagadoDAL
    Public Const BookName As String = "Estatus Pagado"
    Public Const TemplateVersion As String = "4.4.0.8"

    Sub New()

        gg = New ClS_EstatusPagadoDAL

    End Sub

    ''' <summary>
    ''' Holds no value of its own; both get and set go straight to the data-access object.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return gg.ConnectionString
        End Get
        Set(ByVal value As String)
            gg.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Retorna codigo de insert
    ''' </summary>
    ''' <returns>codigo de insert</returns>
    Public Function Insert(ByVal EstatusPagadoInfo As ClS_EstatusPagadoInfo) As Integer

        Return gg.Insert(EstatusPagadoInfo)

    End Function

    ''' <summary>
    ''' Retorna codigo de update
    ''' </summary>
    ''' <returns>filas afectadas</returns>
    Public Function Update(ByVal EstatusPagadoInfo As ClS_EstatusPagadoInfo) As Integer

        Return gg.Update(EstatusPagadoInfo)

    End Function

    Public Function GetentityObject(ByVal Row As DataRow) As ClS_EstatusPagadoInfo

        Return gg.GetentityObject(Row)

    End Function

    ''' <summary>
    ''' Private, so code outside this class can only reach the single-row overload; this one returns
    ''' whatever the data layer's parameterless version gives.
    ''' </summary>
    Private Function GetentityObject() As List(Of ClS_EstatusPagadoInfo)

        Return gg.GetentityObject

    End Function

    Public Function InstallDefaultValues() As Boolean
        Return gg.InstallDefaultValues
    End Function

    Public Function GetEstadosPagado() As DataTable
        Return gg.GetEstadosPagado()
    End Function

    ''' <summary>
    ''' Retorna el nombre del estado pagado
    ''' </summary>
    Public Function GetEstado(ByVal id As Object) As String
        ' CInt runs before the data layer is reached: Nothing becomes 0, while a non-numeric
        ' string throws InvalidCastException here.
        Return gg.GetEstado(CInt(id))
    End Function

    Public Function GetEstatusPagadoBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
        Try
            Dim _BookName As String = p.a(917272894)
            Dim eBk As New CLS_BookInfo
            With eBk
                ' Both folio counters start at 1 for a new book.
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login
                .Name = p.a(917154065)
                .Description = p.a(917272859)
                .IsForModule = True
                .ModuleName = m.rr()
                .Status = CLS_BookInfo.eStatus.Desarrollo
            End With
            Dim eFields As New CLS_Template_Field_Collection()
            Dim oField As New CLS_Template_Fields()

            ' Both fields share type, length and width 500, TabIndex 5, the header section and the
            ' mandatory flag; they differ only in texts and vertical position, 20 versus 40.
            With oField
                .Coord_X = 0
                .Coord_Y = 20
                .Description = p.a(917203991)
                .Documentation = p.a(917372767)
                .FieldName = p.a(917075893)
                .FieldType = p.a(917076214)
                .isMandatory = True
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = CLS_Template.E_SectionType.Encabezado
                .TabIndex = 5
                .Width = 500
            End With
            eFields.Add(oField)

            oField = New CLS_Template_Fields()

            With oField
                .Coord_X = 0
                .Coord_Y = 40
                .Description = p.a(917372710)
                .Documentation = p.a(917272826)
                .FieldName = p.a(917074906)
                .FieldType = p.a(917076214)
                .isMandatory = True
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = CLS_Template.E_SectionType.Encabezado
                .TabIndex = 5
                .Width = 500
            End With
            eFields.Add(oField)
            Dim eTemplate As New CLS_Template()
            With eTemplate
                ' The template reuses the book's Name, so both carry the same text.
                .Description = eBk.Name
                .Fields = eFields
                .Version = p.a(917308941)
            End With

            Return New CLS_BookStructure(_AssemblyName, eBk, _BookName, eTemplate)

        Catch ex As Exception
            ' Any failure is written to the console and rethrown as a plain Exception with the
            ' prefixed message; the original is not attached as an inner exception, so its type
            ' and stack trace are lost to callers.
            Dim _Msg As String = p.a(917272784) & ex.Message
            Console.WriteLine(_Msg)
            Throw New Exception(_Msg)
        End Try
    End Function

End Class
