' Saves and reads the product info record through a data-layer object of the same name, choosing
' insert or update by Id. After each save it tries to report the product's version to a license
' service. The Save overload with no arguments reads the current record, sets its version field to
' a fixed text and saves it through the other overload.
Option Strict On
Namespace Estuder.BusinessLayer
Public Class CLS_ProductInfo
    Public Const EstuderExeFile As String = "Estuder.exe"

    Private mOBJProductInfo As New DataLayer.CLS_ProductInfo
    Public Property ConnectionString() As String
        Get
            Return mOBJProductInfo.ConnectionString
        End Get
        Set(ByVal value As String)
            mOBJProductInfo.ConnectionString = value
        End Set
    End Property

    Public Function GetEntityObject() As EntityObjects.CLS_ProductInfo
        Return mOBJProductInfo.GetEntityObject()
    End Function

    Public Function Save(ByVal ProductInfo As EntityObjects.CLS_ProductInfo) As Integer
        Try
            Dim iResult As Integer = 0
            If Not ProductInfo Is Nothing Then
                If ProductInfo.Id = 0 Then
                    iResult = mOBJProductInfo.Insert(ProductInfo)
                Else
                    iResult = mOBJProductInfo.Update(ProductInfo)
                End If
                ' Reporting to the license service is best effort: any error there is swallowed,
                ' so the result of the database save is returned either way.
                Try
                    Dim License As New Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    License.LicenseServiceActive()
                    License.UpdateProjectVersion(CInt(PROCNASA.GLOBAL.CONFIG.ProjectCode), ProductInfo.EstuderVersion)
                Catch
                    'Do Nothing
                End Try
                Return iResult
            Else
                Throw New Exception("Error el entity objects de ProductInfo es nulo.")
            End If
        Catch ex As Exception
            ' A null argument or a data-layer failure ends up here and is rethrown carrying only
            ' its message.
            Dim strEx As String = String.Format("Error al salvar el registro en la tabla ProductInfo. Ex: [{0}].", ex.Message)
            Console.WriteLine(strEx)
            Throw New Exception(strEx)
        End Try
    End Function
    Public Function Save() As Integer
        Try
            Dim EstuderVersion As String = "ESTUDER_VERSION"
            Dim oProductInfo As EntityObjects.CLS_ProductInfo = mOBJProductInfo.GetEntityObject
            Dim Id As Integer
            If Not String.IsNullOrEmpty(EstuderVersion) Then
                oProductInfo.EstuderVersion = EstuderVersion
                ' The integer returned by Save is discarded; this method returns the record's Id
                ' instead, and any exception, including the rethrown one from Save, makes it
                ' return -1.
                Save(oProductInfo)
            End If
            Id = CInt(oProductInfo.Id)
            Return Id
        Catch
            Return -1
        End Try
    End Function
End Class
End Namespace
