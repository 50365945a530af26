Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>The employees' book (eEmployee) of payroll records (CLS_EmployeeInfo), its structure and its default integrator.</summary>
    Public Class CLS_EmployeeBAL
        Public Const BookName As String = "eEmployee"
        Public Const TemplateVersion As String = "4.2.0.2"
        Public Const DefaultIntegradorCode As String = "eIntegradorEmpleados"

        Private ReadOnly m_DataLayer As New EmployeeDAL

        Public Property ConnectionString As String
            Get
                Return m_DataLayer.ConnectionString
            End Get
            Set(value As String)
                m_DataLayer.ConnectionString = value
            End Set
        End Property

        ''' <summary>One text field per column that CLS_EmployeeInfo.FieldName names, the document's number aside.</summary>
        Public Function GetEmployeeBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim Fields = GetType(CLS_EmployeeInfo.FieldName).GetFields().Select(Function(f) CStr(f.GetValue(Nothing))).
                Where(Function(n) n <> CLS_EmployeeInfo.FieldName.Id).Select(Function(n) (n, n, 250, False)).ToArray()
            Return DefaultBookStructure.Build(AssemblyName, BookName, "Empleados", TemplateVersion, "employeeImg", Fields)
        End Function

        Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo
            Return DefaultBookStructure.GetOrCreateIntegrador(DefaultIntegradorCode, BookName, "Integrador Empleados", "Integrador default del sistema para ver Empleados.")
        End Function

        ''' <summary>The employee with this employee number, or Nothing.</summary>
        Public Function GetEmployeeByNumEmpleado(ByVal NumEmpleado As String) As CLS_EmployeeInfo
            Return m_DataLayer.GetByNumEmpleado(NumEmpleado)
        End Function

        ''' <summary>Updates the employee, or stores it when it has no number yet; returns its number.</summary>
        Public Function Save(ByVal EmployeeInfo As CLS_EmployeeInfo) As Integer
            If EmployeeInfo.Id > 0 Then
                m_DataLayer.UpdateRecord(EmployeeInfo)
                Return CInt(EmployeeInfo.Id)
            End If
            Return m_DataLayer.InsertRecord(EmployeeInfo)
        End Function

        Private Class EmployeeDAL
            Inherits CLS_BookDAL(Of CLS_EmployeeInfo)

            Protected Overrides ReadOnly Property BookName As String
                Get
                    Return CLS_EmployeeBAL.BookName
                End Get
            End Property

            Public Function GetByNumEmpleado(ByVal NumEmpleado As String) As CLS_EmployeeInfo
                Return Record(String.Format("{0} = @p0", Column("NumEmpleado")), NumEmpleado)
            End Function
        End Class
        ''' <summary>
        ''' The default subset of the employees (code eSubsetEmpleados) over the book itself; the one stored under that
        ''' code when it exists, Nothing while the book does not.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Const SubsetCode As String = "eSubsetEmpleados"
            Dim SubSetBAL As New InternalBooks.CLS_SubSet() With {.ConnectionString = ConnectionString}
            Dim SubSet As CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration(SubsetCode)
            If SubSet IsNot Nothing Then Return SubSet
            Dim BookId As Integer = New CLS_Book() With {.ConnectionString = ConnectionString}.GetId(BookName)
            If BookId <= 0 Then Return Nothing
            SubSet = New CLS_SubsetInfo() With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayExcelButton = True, .DisplayPreviewButton = True,
                .SourceId = BookId, .AllowEditOnGrid = True, .SourceType = CLS_SubsetInfo.eSubSetSourceType.BOOK, .Title = "Empleados"}
            SubSet.Id = SubSetBAL.Save(SubSet)
            Return SubSet
        End Function

    End Class
End Namespace
