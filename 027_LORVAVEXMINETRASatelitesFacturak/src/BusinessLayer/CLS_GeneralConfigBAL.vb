Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer
    ''' <summary>
    ''' Business side of Facturak's general configuration, the one document of the book
    ''' eFact_GralConfig: read, written and installed through CLS_GeneralConfigDAO.
    ''' </summary>
    Public Class CLS_GeneralConfigBAL
        Public Const TemplateVersion As String = "1.0.0.0"

        Private ReadOnly dq As New CLS_GeneralConfigDAO

        Public Property ConnectionString As String
            Get
                Return dq.ConnectionString
            End Get
            Set(value As String)
                dq.ConnectionString = value
            End Set
        End Property

        ''' <summary>The stored configuration; while none is stored, one with its defaults.</summary>
        Public Function LoadGeneralConfiguracion() As CLS_GeneralConfigInfo
            Return If(dq.GetEntityObject(), New CLS_GeneralConfigInfo)
        End Function

        ''' <summary>Updates the stored configuration, or stores it when it has no Id yet; returns its Id.</summary>
        Public Function Save(ByVal GeneralConfigInfo As CLS_GeneralConfigInfo) As Integer
            If GeneralConfigInfo.Id > 0 Then
                dq.Update(GeneralConfigInfo)
            Else
                GeneralConfigInfo.Id = dq.Insert(GeneralConfigInfo)
            End If
            Return GeneralConfigInfo.Id
        End Function

        ''' <summary>Stores the configuration with its defaults while none is stored (the satellites' installers).</summary>
        Public Sub VerifyGuardataSetup()
            If dq.GetEntityObject() Is Nothing Then Save(New CLS_GeneralConfigInfo)
        End Sub

        ''' <summary>
        ''' The book and its template: one header field per column of CLS_GeneralConfigInfo.FieldName
        ''' (flags and numbers as numbers, the rest as text).
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim Fields As New List(Of (Name As String, Caption As String, FieldType As String, Length As Integer, Mandatory As Boolean))
            For Each Column As Reflection.FieldInfo In GetType(CLS_GeneralConfigInfo.FieldName).GetFields()
                Dim Name As String = CStr(Column.GetValue(Nothing))
                If Name = CLS_GeneralConfigInfo.FieldName.Id Then Continue For
                Dim Member As Reflection.PropertyInfo = GetType(CLS_GeneralConfigInfo).GetProperty(Column.Name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
                Dim IsText As Boolean = Member Is Nothing OrElse Member.PropertyType Is GetType(String)
                Fields.Add((Name, Name, If(IsText, CLS_Template_Fields.TYPE_String, CLS_Template_Fields.DATA_ENTERO), If(IsText, 500, 10), False))
            Next
            Return DefaultBookStructure.Build(AssemblyName, CLS_GeneralConfigDAO.m_BookName, "Configuración general de Facturak", TemplateVersion, CLS_GeneralConfigDAO.m_BookName, Fields.ToArray())
        End Function
    End Class
End Namespace
