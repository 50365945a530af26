' Forwards insert, update, delete, search and help-table requests for module variables to a
' data-access object, unchanged. The data object is built in the constructor, so a connection
' string set later is copied onto it at once.
Option Strict On
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer
Namespace Estuder.BusinessLayer
Public Class CLS_ModuleVariablesBAL

    Private moCfgDAL As CLS_ModuleVariablesDAL

    Sub New()
        moCfgDAL = New CLS_ModuleVariablesDAL
    End Sub

    ''' <summary>
    ''' Kept here as well as on the data object so that the getter has something to return; the data
    ''' object has no connection string until this property is set.
    ''' </summary>
    Private mstrCnx As String
    Public Property ConnectionString() As String
        Get
            Return mstrCnx
        End Get
        Set(ByVal Value As String)
            mstrCnx = Value
            If Not moCfgDAL Is Nothing Then
                moCfgDAL.ConnectionString = mstrCnx
            End If
        End Set
    End Property


    Public Function Insert(ByVal ModuleVariablesInfo As EntityObjects.CLS_ModuleVariablesInfo) As Integer
        Return moCfgDAL.Insert(ModuleVariablesInfo)
    End Function

    Public Function Update(ByVal ModuleVariablesInfo As EntityObjects.CLS_ModuleVariablesInfo) As Integer
        Return moCfgDAL.Update(ModuleVariablesInfo)
    End Function

    Public Function Delete(ByVal ModuleVarianlesInfo As EntityObjects.CLS_ModuleVariablesInfo) As Integer
        Return moCfgDAL.Delete(ModuleVarianlesInfo)
    End Function

    ''' <summary>
    ''' Returns whatever array the data layer builds from the sample object passed in.
    ''' </summary>
    Public Function findBy(ByVal Var As EntityObjects.CLS_ModuleVariablesInfo) As EntityObjects.CLS_ModuleVariablesInfo()
        Return moCfgDAL.findBy(Var)
    End Function

    Public Function GetSimpleHelpTable() As DataTable
        Return moCfgDAL.GetSimpleHelpTable()
    End Function
    Public Function GetSimpleHelpTable(ByVal OptionType As String) As DataTable
        Return moCfgDAL.GetSimpleHelpTable(OptionType)
    End Function

End Class
End Namespace
