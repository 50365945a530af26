Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA

Namespace BusinessLayer.Interfaces
''' <summary>
''' Wraps CLS_InterfazMsDynamicsGPDAO. It builds the eBook layout for the connection settings and
''' passes the save calls on. Any failure is rethrown as a plain Exception with a Spanish message.
''' </summary>
Public Class CLS_InterfazMsDynamicsGPBAL

    ''' <summary>
    ''' GetBookStructure does not use this constant. Its local BookName hides it, so the structure
    ''' is filed as "GeneralConfig".
    ''' </summary>
    Public Const BookName As String = "Conexion Servidor"
    ''' <summary>
    ''' Each BAL instance gets one DAO, which both Guardar methods share. GetDocumentId builds its
    ''' own.
    ''' </summary>
    Private _InterfazMsDynamicsGPDAO As New CLS_InterfazMsDynamicsGPDAO

#Region "HOMOLOGAR ESTRUCTURA EBOOK EN DAO DE CADA INTERFAZ PARA QUE AL INSTALAR SE TENGA LA ESTRUCTURA DE LOS EBOOKS PARA LA INTERFAZ"


    ''' <summary>
    ''' Any failure, including an unset [GLOBAL].gUsuario, reaches the caller as a plain Exception.
    ''' Its message contains the original message, but the original exception is not attached.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            ' This hides the class constant, so this value, not "Conexion Servidor", goes to
            ' CLS_BookStructure.
            Dim BookName As String = "GeneralConfig"
            Dim BookInfo As New CLS_BookInfo
            With BookInfo
                ' A new book starts with its current folio equal to its first one.
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = [GLOBAL].gUsuario.Login
                .Name = LNG_Consts.eBook.BookName.InterfazMsDynamicsGPCfg
                .Description = "Interfaz Microsoft Dynamics GP - Config Interfaz"
                .Status = CLS_BookInfo.eStatus.Open
            End With
            Dim Template As New CLS_Template
            With Template
                .Description = LNG_Consts.eBook.BookName.InterfazMsDynamicsGPCfg
                .Fields = GetFieldCollectionStructure()
            End With
            Return New CLS_BookStructure(AssemblyName, BookInfo, BookName, Template)
        Catch ex As Exception
            Dim strMensaje As String = String.Format("No se pudo cargar la estrutura del Ebook de Configuracion de la Interfaz. Motivo: {0}", ex.Message)
            Console.WriteLine(strMensaje)
            Throw New Exception(strMensaje)
        End Try
    End Function

    ''' <summary>
    ''' Four mandatory text fields of up to 50 characters each. They sit at X 5 and Y 5, 25, 45, 65,
    ''' a step of 20. TabIndex 0, 10, 15, 20 follows the same top-to-bottom order. A new field needs
    ''' a Y and a TabIndex that keep both sequences in step.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try
            Dim _fields As New CLS_Template_Field_Collection
            Dim _field As New CLS_Template_Fields
            With _field
                '' Coordenadas X-Y en la hoja para ubicar el campo
                .Coord_X = 5
                .Coord_Y = 5
                '' Nombre del campo de la hoja
                .Description = "SQL Server"
                .Documentation = "Nombre del Servidor de la Base de Datos"
                '' Nombre del Control en el llenado de la Hoja
                .FieldName = "SqlServerName"
                '' Tipo de Dato del Campo
                .FieldType = LNG_Consts.eBook.FieldTypes.String

                '' Longitud - Letra - Ceros a la Izquierda para el campo.
                .isMandatory = True 'True = Obligatorio - False = No obligatorio
                .Length = 50
                ' Only the server field sets Letter; the other three leave it empty.
                .Letter = LNG_Consts.eBook.AccessType.Editable
                .Read_Only = False ''True = Solo de lectura - False = Escribir
                '' Tipo de Informacion que capturan los campos E:Editable, T:Titulos
                '' D:Detalle, P:Pie de Pagina
                .SectionType = "E"
                .TabIndex = 0
                _fields.Add(_field)

            End With
            Dim _field1 As New CLS_Template_Fields
            With _field1
                '' Coordenadas X-Y en la hoja para ubicar el campo
                .Coord_X = 5
                .Coord_Y = 25
                '' Nombre del campo de la hoja
                .Description = "User"
                .Documentation = "Nombre del Usuario de la Base de Datos"
                '' Nombre del Control en el llenado de la Hoja
                .FieldName = "SqlUser"
                '' Tipo de Dato del Campo
                .FieldType = LNG_Consts.eBook.FieldTypes.String

                '' Longitud - Letra - Ceros a la Izquierda para el campo.
                .isMandatory = True 'True = Obligatorio - False = No obligatorio
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False ''True = Solo de lectura - False = Escribir
                '' Tipo de Informacion que capturan los campos E:Editable, T:Titulos
                '' D:Detalle, P:Pie de Pagina
                .SectionType = "E"
                .TabIndex = 10
                _fields.Add(_field1)

            End With
            Dim _field2 As New CLS_Template_Fields
            With _field2
                '' Coordenadas X-Y en la hoja para ubicar el campo
                .Coord_X = 5
                .Coord_Y = 45
                '' Nombre del campo de la hoja
                .Description = "Password"
                .Documentation = "Password de Usuario Sql Server"
                '' Nombre del Control en el llenado de la Hoja
                .FieldName = "SqlPassword"
                '' Tipo de Dato del Campo
                .FieldType = LNG_Consts.eBook.FieldTypes.String

                '' Longitud - Letra - Ceros a la Izquierda para el campo.
                .isMandatory = True 'True = Obligatorio - False = No obligatorio
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False ''True = Solo de lectura - False = Escribir
                '' Tipo de Informacion que capturan los campos E:Editable, T:Titulos
                '' D:Detalle, P:Pie de Pagina
                .SectionType = "E"
                .TabIndex = 15
                _fields.Add(_field2)

            End With
            Dim _field3 As New CLS_Template_Fields
            With _field3
                '' Coordenadas X-Y en la hoja para ubicar el campo
                .Coord_X = 5
                .Coord_Y = 65
                '' Nombre del campo de la hoja
                .Description = "Database"
                .Documentation = "Nombre de la Base de Datos"
                '' Nombre del Control en el llenado de la Hoja
                .FieldName = "DatabaseName"
                '' Tipo de Dato del Campo
                .FieldType = LNG_Consts.eBook.FieldTypes.String

                '' Longitud - Letra - Ceros a la Izquierda para el campo.
                .isMandatory = True 'True = Obligatorio - False = No obligatorio
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False ''True = Solo de lectura - False = Escribir
                '' Tipo de Informacion que capturan los campos E:Editable, T:Titulos
                '' D:Detalle, P:Pie de Pagina
                .SectionType = "E"
                .TabIndex = 20
                _fields.Add(_field3)

            End With

            Return _fields
        Catch ex As Exception
            Dim strMensaje As String = String.Format("No se pudo cargar la estructura del Ebook de Configuración para MsDynamicsGP. Motivo: {0}", ex.Message)
            Console.WriteLine(strMensaje)
            Throw New Exception(strMensaje)
        End Try
    End Function

#End Region


    Public Function GetDocumentId() As Integer
        ' This local instance hides the class field, so each call builds its own DAO.
        Dim _InterfazMsDynamicsGPDAO As New CLS_InterfazMsDynamicsGPDAO
        Return _InterfazMsDynamicsGPDAO.GetDocumentId()
    End Function
    ''' <summary>
    ''' Failures reach the caller as a plain Exception, with the DAO message wrapped in a fixed
    ''' Spanish text. Callers cannot catch by the original exception type.
    ''' </summary>
    Public Sub Guardar_MsDynamicsGP_CLT(ByVal GenericSQLOperation As CLS_InterfaseGenericOperationInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo)
        Try
            _InterfazMsDynamicsGPDAO.Guardar_MsDynamicsGP_CLT(GenericSQLOperation, ComprobanteInfo)
        Catch ex As Exception
            Dim strError As String = String.Format("No se pudo Guardar las operaciones a la Interfaz de Sql Server para MsDynamicsGP. Motivo: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps failures the same way as Guardar_MsDynamicsGP_CLT, with the same message text, so the
    ''' console line does not say which of the two failed.
    ''' </summary>
    Public Sub Guardar_MsDynamicsGP_PRO(ByVal GenericSQLOperation As CLS_OperacionInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo)
        Try
            _InterfazMsDynamicsGPDAO.Guardar_MsDynamicsGP_PRO(GenericSQLOperation, ComprobanteInfo)
        Catch ex As Exception
            Dim strError As String = String.Format("No se pudo Guardar las operaciones a la Interfaz de Sql Server para MsDynamicsGP. Motivo: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Sub


End Class
End Namespace
