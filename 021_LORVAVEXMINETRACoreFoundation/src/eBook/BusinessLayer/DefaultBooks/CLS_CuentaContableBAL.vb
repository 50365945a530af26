Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The chart of accounts (book eCuentas): an account by its key, the accounts as a table, and the
    ''' automatic creation of an entity's account (a client's, a product's) under a given account.
    ''' </summary>
    Public Class CLS_CuentaContableBAL
        Public Const BookName As String = "eCuentas"

        Private ReadOnly m_DataLayer As New CLS_CuentaContableDAL

        Public Property ConnectionString As String
            Get
                Return m_DataLayer.ConnectionString
            End Get
            Set(value As String)
                m_DataLayer.ConnectionString = value
            End Set
        End Property

        ''' <summary>The accounts the caller works with (as GetCuentasContablesExt gives them).</summary>
        Public Property HelperDataTable As DataTable

        ''' <summary>The help that lists the chart's accounts (key and description), made on first use.</summary>
        Public Shared Function GetHelp_CuentaNivel8() As Integer
            Return DefaultBookStructure.GetOrCreateHelp(BookName, "AYUDA-CuentasNivel8", "CveCtaContable", "Descripcion")
        End Function

        ''' <summary>The account with this key, or Nothing.</summary>
        Public Function GetCuentaInfo(ByVal CveCtaContable As String) As CLS_CuentaContableInfo
            Return m_DataLayer.GetByClave(CveCtaContable)
        End Function

        ''' <summary>The accounts whose key and description match the patterns (LIKE; empty matches all).</summary>
        Public Function GetCuentasContablesExt(ByVal Clave As String, ByVal Descripcion As String) As DataTable
            Return m_DataLayer.GetCuentas(Clave, Descripcion)
        End Function

        ''' <summary>
        ''' Gives the entity record of the dataset an account under CuentaMayor and returns its key
        ''' (Nothing without CuentaMayor). Its description is the record's value of the first of the
        ''' named fields that the record holds and fills, else the entity's number; an account under
        ''' CuentaMayor with that description already is the entity's. A new key is CuentaMayor's key
        ''' and the next four-digit number among its accounts.
        ''' </summary>
        Public Function AltaCuenta_Automatica(ByVal Datos As CLS_BookDataset, ByVal CuentaMayor As CLS_CuentaContableInfo, ByVal Id As Integer, ByVal ParamArray Campos As String()) As String
            If CuentaMayor Is Nothing Then Return Nothing
            Dim Descripcion As String = Id.ToString()
            If Datos IsNot Nothing AndAlso Datos.HeaderTable.Rows.Count > 0 Then
                Dim Row As DataRow = Datos.HeaderTable.Rows(0)
                Dim Campo As String = Campos.FirstOrDefault(Function(c) Not String.IsNullOrEmpty(c) AndAlso Row.Table.Columns.Contains(c) AndAlso Not String.IsNullOrWhiteSpace(Row(c).ToString()))
                If Campo IsNot Nothing Then Descripcion = Row(Campo).ToString().Trim()
            End If
            Dim Subcuentas As List(Of CLS_CuentaContableInfo) = m_DataLayer.GetSubcuentas(CuentaMayor.CveCtaContable)
            Dim Existente As CLS_CuentaContableInfo = Subcuentas.FirstOrDefault(Function(c) c.Descripcion = Descripcion)
            If Existente IsNot Nothing Then Return Existente.CveCtaContable
            Dim Siguiente As Integer = 1 + CInt(Subcuentas.Select(Function(c) Val(c.CveCtaContable.Substring(c.CveCtaContable.LastIndexOf("-"c) + 1))).DefaultIfEmpty(0).Max())
            Dim Cuenta As New CLS_CuentaContableInfo With {
                .CveCtaContable = String.Format("{0}-{1:0000}", CuentaMayor.CveCtaContable, Siguiente),
                .Descripcion = Descripcion,
                .Nivel = CuentaMayor.Nivel + 1,
                .CtaPadre = CuentaMayor.CveCtaContable}
            m_DataLayer.InsertRecord(Cuenta)
            Return Cuenta.CveCtaContable
        End Function
    End Class
End Namespace
