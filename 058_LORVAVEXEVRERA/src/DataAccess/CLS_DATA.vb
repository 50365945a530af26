Imports System.Data.SqlClient

Namespace DataAccess
    ''' <summary>
    ''' A SqlDataAdapter over one connection string. SetDataAdapter_ gives it its SELECT, and a
    ''' command builder supplies the INSERT, UPDATE and DELETE that DataAdapter.Update sends back.
    ''' </summary>
    Public Class CLS_DATA
        Private m_ConnectionString As String = String.Empty
        Private m_DataAdapter As SqlDataAdapter
        Private m_CommandBuilder As SqlCommandBuilder

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            SetConnection_(ConnectionString)
        End Sub

        Public ReadOnly Property DataAdapter As SqlDataAdapter
            Get
                Return m_DataAdapter
            End Get
        End Property

        Public Sub SetConnection_(ByVal ConnectionString As String)
            m_ConnectionString = ConnectionString
        End Sub

        Public Sub SetDataAdapter_(ByVal SelectQuery As String)
            m_DataAdapter = New SqlDataAdapter(SelectQuery, New SqlConnection(m_ConnectionString))
            m_CommandBuilder = New SqlCommandBuilder(m_DataAdapter)
        End Sub
    End Class
End Namespace
