Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>The processes (buttons) the programs offer (book iProcess).</summary>
    Public Class CLS_Button
        Inherits CLS_BookDAL(Of CLS_ButtonInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_Button.m_BookName
            End Get
        End Property

        Public Shared Function GetEntityObject(ByVal Id As Integer) As CLS_ButtonInfo
            Return New CLS_Button().GetById(Id)
        End Function

        ''' <summary>The button of that program, section and prompt, or Nothing.</summary>
        Public Shared Function GetEntityObject(ByVal ProgramName As String, ByVal SectionName As String, ByVal Prompt As String) As CLS_ButtonInfo
            Dim Dal As New CLS_Button
            Return Dal.Record(String.Format("{0} = @p0 AND {1} = @p1 AND {2} = @p2", Dal.Column("ProgramName"), Dal.Column("ProgramSectionName"), Dal.Column("Prompt")),
                              ProgramName, SectionName, Prompt)
        End Function

        Public Shared Function Insert(ByVal Button As CLS_ButtonInfo) As Integer
            Return New CLS_Button().InsertRecord(Button)
        End Function

        Public Shared Function Update(ByVal Button As CLS_ButtonInfo) As Integer
            Return New CLS_Button().UpdateRecord(Button)
        End Function

        Public Function Delete(ByVal Id As Integer) As Boolean
            Return DeleteRecord(Id) > 0
        End Function

        Public Shared Function FindBy(ByVal Button As CLS_ButtonInfo) As List(Of CLS_ButtonInfo)
            Return New CLS_Button().Search(Button)
        End Function
    End Class
End Namespace
