Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer

    ''' <summary>
    ''' Mail rules (CLS_EmailRulersInfo): a rule of a receipt's operation type whose field conditions
    ''' all hold in the receipt's report data picks the mail template the receipt is sent with. The
    ''' rules are a book: its header holds the rule, its detail the "Table.Field" conditions.
    ''' </summary>
    Public Class CLS_EmailRulerBAL

        Public Const BookName As String = "eFact_EmailRulers"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG.SystemConnectionString

        ''' <summary>
        ''' The template of the first rule of the series' operation type whose conditions all match
        ''' a row of the named table in ds (compared ignoring case), or Nothing when none matches.
        ''' </summary>
        Public Function GetMailTemplateRuler(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo, ByVal ds As DataSet) As CLS_MailTemplateInfo
            If SerieInfo Is Nothing OrElse ds Is Nothing Then Return Nothing

            For Each rule As CLS_EmailRulersInfo In GetRules(CInt(SerieInfo.OperationType))
                If rule.IdEmailTemplate > 0 AndAlso rule.RulerFieldName.TrueForAll(Function(condition) Matches(condition, ds)) Then
                    Dim templates As List(Of CLS_MailTemplateInfo) = New CLS_MailTemplateDAO With {.ConnectionString = ConnectionString}.GetMailTemplates()
                    If templates IsNot Nothing Then Return templates.Find(Function(t) t.Id = rule.IdEmailTemplate)
                End If
            Next
            Return Nothing
        End Function

        Private Shared Function Matches(ByVal condition As CLS_EmailRulersInfo.RulerFieldNames, ByVal ds As DataSet) As Boolean
            Dim parts() As String = Split(condition.FieldName, ".")
            If parts.Length <> 2 OrElse Not ds.Tables.Contains(parts(0)) OrElse Not ds.Tables(parts(0)).Columns.Contains(parts(1)) Then Return False
            For Each row As DataRow In ds.Tables(parts(0)).Rows
                If String.Compare(row(parts(1)).ToString.Trim, condition.FieldValue, True) = 0 Then Return True
            Next
            Return False
        End Function

        ''' <summary>The rules of one operation type with their conditions, in the order they were written.</summary>
        Public Function GetRules(ByVal OperationType As Integer) As List(Of CLS_EmailRulersInfo)
            Dim rules As New List(Of CLS_EmailRulersInfo)
            Dim oMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim headerTable As String = oMaestra.GetHeaderTableName(BookName)
            Dim detailTable As String = oMaestra.GetDetailTableName(BookName)
            If String.IsNullOrEmpty(headerTable) OrElse String.IsNullOrEmpty(detailTable) Then Return rules

            Dim parameters As New Hashtable From {{"@OperationType", OperationType}}
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where {1} = @OperationType order by {2}", headerTable, CLS_EmailRulersInfo.DataBaseFieldname.OperationType, CLS_EmailRulersInfo.DataBaseFieldname.Id), parameters, ConnectionString, 0)
            For Each row As DataRow In dt.Rows
                Dim rule As New CLS_EmailRulersInfo With {
                    .Id = CInt(row(CLS_EmailRulersInfo.DataBaseFieldname.Id)),
                    .Name = row(CLS_EmailRulersInfo.DataBaseFieldname.Name).ToString.Trim,
                    .Description = row(CLS_EmailRulersInfo.DataBaseFieldname.Description).ToString.Trim,
                    .OperationType = OperationType,
                    .IdEmailTemplate = Val(row(CLS_EmailRulersInfo.DataBaseFieldname.IdEmailTemplate).ToString)}
                Dim fields As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where {1} = @Id", detailTable, CLS_EmailRulersInfo.DataBaseFieldname.Id), New Hashtable From {{"@Id", rule.Id}}, ConnectionString, 0)
                For Each field As DataRow In fields.Rows
                    rule.RulerFieldName.Add(New CLS_EmailRulersInfo.RulerFieldNames With {
                        .FieldName = field(CLS_EmailRulersInfo.RulerFieldNames.Fieldnames.FieldName).ToString.Trim,
                        .FieldValue = field(CLS_EmailRulersInfo.RulerFieldNames.Fieldnames.FieldValue).ToString.Trim})
                Next
                rules.Add(rule)
            Next
            Return rules
        End Function

        ''' <summary>
        ''' The book of the mail rules: name, description, operation type and template in the header,
        ''' the "Table.Field" conditions and their values in the detail.
        ''' </summary>
        Public Function GetBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
            Dim _BookInfo As New CLS_BookInfo()
            With _BookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = gUsuario.Login
                .Name = BookName
                .Description = "Reglas de Correo"
                .Status = CLS_BookInfo.eStatus.ACTIVO
                .IsForModule = True
                .ModuleName = My.Resources.AssemblyName
            End With

            Dim fields As New CLS_Template_Field_Collection
            Dim tabIndex As Integer = 0
            For Each field In {({CLS_EmailRulersInfo.DataBaseFieldname.Name, "Nombre", "TEXTO", "E"}),
                               ({CLS_EmailRulersInfo.DataBaseFieldname.Description, "Descripcion", "TEXTO", "E"}),
                               ({CLS_EmailRulersInfo.DataBaseFieldname.OperationType, "Tipo de operacion", "NUMERO", "E"}),
                               ({CLS_EmailRulersInfo.DataBaseFieldname.IdEmailTemplate, "Plantilla de correo", "NUMERO", "E"}),
                               ({CLS_EmailRulersInfo.RulerFieldNames.Fieldnames.FieldName, "Campo Filtro", "TEXTO", "D"}),
                               ({CLS_EmailRulersInfo.RulerFieldNames.Fieldnames.FieldValue, "Campo Valor", "TEXTO", "D"})}
                tabIndex += 5
                fields.Add(New CLS_Template_Fields With {
                    .Coord_X = 0, .Coord_Y = If(field(3) = "E", tabIndex * 4, 0),
                    .Description = field(1), .Documentation = field(1), .FieldName = field(0), .FieldType = field(2),
                    .isMandatory = field(3) = "E", .Length = If(field(2) = "TEXTO", 500, 30), .Letter = "",
                    .Read_Only = False, .SectionType = field(3), .TabIndex = tabIndex, .Width = 300})
            Next

            Dim _Template As New CLS_Template With {.Description = BookName, .Fields = fields}
            Return New CLS_BookStructure(_AssemblyName, _BookInfo, "Book para almacenar las reglas de correo.", _Template)
        End Function

    End Class

End Namespace
