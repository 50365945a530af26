Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' The controls a template adds to a document's page (book ComplementaryTemplateControls),
    ''' with the fields each relates.
    ''' </summary>
    Public Class CLS_ComplementaryTemplateControls
        Inherits CLS_BookDAL(Of CLS_ComplementaryTemplateControlInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "ComplementaryTemplateControls"
            End Get
        End Property

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_ComplementaryTemplateControlInfo
            Return GetById(Id)
        End Function

        Public Function Insert(ByVal ControlInfo As CLS_ComplementaryTemplateControlInfo) As Integer
            Return InsertRecord(ControlInfo)
        End Function

        Public Function Update(ByVal ControlInfo As CLS_ComplementaryTemplateControlInfo) As Integer
            UpdateRecord(ControlInfo)
            Return ControlInfo.Id
        End Function

        Public Function FindBy(ByVal Control As CLS_ComplementaryTemplateControlInfo) As List(Of CLS_ComplementaryTemplateControlInfo)
            Return Search(Control)
        End Function

        ''' <summary>
        ''' The field relations of the control (table COMPLEMENTARY_CONTROL_RELATIONS: ControlId,
        ''' BookSourceField, TargetPrompt).
        ''' </summary>
        Public Function GetControlRelations(ByVal Id As Integer) As List(Of CLS_ComplementaryTemplateControlRelationInfo)
            Return (From Row As DataRow In GetTable(ConnectionString, "SELECT [BookSourceField], [TargetPrompt] FROM [COMPLEMENTARY_CONTROL_RELATIONS] WHERE [ControlId] = @p0 ORDER BY [BookSourceField]", Id).Rows
                    Select New CLS_ComplementaryTemplateControlRelationInfo(Convert.ToString(Row("BookSourceField")), Convert.ToString(Row("TargetPrompt")))).ToList()
        End Function
    End Class
End Namespace
