Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' The books of the signature cycles (cycles, signing groups, signing users): a record is found
    ''' by its key column and saved into the book's header table, its Id being the document number.
    ''' </summary>
    Public MustInherit Class CLS_SignatureCycleBookBAL(Of T As New)
        Private ReadOnly BookName As String
        Private ReadOnly KeyColumn As String

        Public Property ConnectionString As String

        Protected Sub New(ByVal BookName As String, ByVal KeyColumn As String)
            Me.BookName = BookName
            Me.KeyColumn = KeyColumn
        End Sub

        ''' <summary>The record whose key column holds Key; Nothing when there is none or the book is missing.</summary>
        Public Function GetEntityObject(ByVal Key As String) As T
            Dim TableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnectionString)
            If String.IsNullOrEmpty(TableName) Then Return Nothing
            Return FirstOrNothing(Of T)(GetTable(If(ConnectionString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString), String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0", TableName, KeyColumn), Key))
        End Function

        ''' <summary>Updates the record when it has an Id, else inserts it; returns its Id.</summary>
        Public Function Save(ByVal Entity As T) As Integer
            Dim IdProperty = GetType(T).GetProperty("Id")
            Dim Id As Integer = CInt(IdProperty.GetValue(Entity, Nothing))
            Dim Values As New List(Of CLS_FieldValues)
            For Each Pair In Columns(GetType(T))
                If Pair.Key = "Id" Then Continue For
                Dim Value As Object = GetType(T).GetProperty(Pair.Key).GetValue(Entity, Nothing)
                If TypeOf Value Is [Enum] Then Value = Convert.ToInt32(Value)
                If TypeOf Value Is Boolean Then Value = If(CBool(Value), 1, 0)
                Values.Add(New CLS_FieldValues(Pair.Value, Value))
            Next
            If Id > 0 Then
                eBOOK.DataLayer.Functions.UpdateinBook(BookName, Values, Nothing, Id, ConnectionString)
            Else
                Id = eBOOK.DataLayer.Functions.InsertinBook(BookName, Values, Nothing, ConnectionString)
                IdProperty.SetValue(Entity, Id, Nothing)
            End If
            Return Id
        End Function
    End Class

    Public Class CLS_CicloDeFirmasBAL
        Inherits CLS_SignatureCycleBookBAL(Of EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo)
        Public Const m_BookName As String = "iCicloDeFirmas"
        Public Sub New()
            MyBase.New(m_BookName, EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Clave)
        End Sub
    End Class

    Public Class CLS_GruposFirmantesBAL
        Inherits CLS_SignatureCycleBookBAL(Of EntityObjects.InternalBooks.CLS_GruposFirmantesInfo)
        Public Const m_BookName As String = "iGruposFirmantes"
        Public Sub New()
            MyBase.New(m_BookName, EntityObjects.InternalBooks.CLS_GruposFirmantesInfo.FieldName.Clave)
        End Sub
    End Class

    ''' <summary>Signing users have no key of their own: they are found by name.</summary>
    Public Class CLS_UsuariosFirmantesBAL
        Inherits CLS_SignatureCycleBookBAL(Of EntityObjects.InternalBooks.CLS_UsuariosFirmantesInfo)
        Public Const m_BookName As String = "iUsuariosFirmantes"
        Public Sub New()
            MyBase.New(m_BookName, EntityObjects.InternalBooks.CLS_UsuariosFirmantesInfo.FieldName.Nombre)
        End Sub
    End Class
End Namespace
