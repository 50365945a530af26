' Imports one XML invoice file into a saved operation and manages the configuration book that
' drives the import. GetBookStructure and GetFieldCollectionStructure define the "NavisionCfg"
' book and its nine template fields. LoadGeneralConfiguracion returns the saved settings as a
' CLS_XMLNavisionInfo. ImportXMLMGARZA takes that object along with a file. It reads the file's
' "Cabecera" and "Detalle" tables, builds a CLS_OperacionInfo and saves it. It then moves the file
' into a folder under the configured DirectorioSalida. Failures inside the import are reported
' through messages and are not rethrown to the caller.
Imports System.IO
Imports System.Windows.Forms
Imports CO = LORVAVEX.MINETRA.CoreFoundation
Imports CO_ENT = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA
Imports vb = Microsoft.VisualBasic
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Namespace BusinessLayer.Interfaces
Public Class CLS_XMLNavisionBAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const CRF_AÑOMES As String = "CRF_AÑOMES"
    ''' <summary>
    ''' Set only by LoadGeneralConfiguracion; the other members do not read it.
    ''' </summary>
    Private _dao As CLS_XMLNavisionDAO
    Private _table As DataTable
    Public Const BookName As String = "NavisionCfg"

    ''' <summary>
    ''' The nine fields are laid out in one column, 20 units apart on Y, from 5 to 165. The two
    ''' directory fields are indented to X = 25. Tab indexes run 0, 5, 10 … 30, and both directory
    ''' fields use 50.
    ''' </summary>
    Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try

            Dim objDatos As New CLS_Template_Field_Collection
            Dim objTemplateField As New CLS_Template_Fields



            objTemplateField.Coord_X = 5
            objTemplateField.Coord_Y = 5
            ' A numeric default to match FieldType "N". The default configuration selected is id
            ' 1.
            objTemplateField.DefaultValue = 1
            objTemplateField.Description = "Identificador de configuración seleccionada"
            objTemplateField.Documentation = "Permite indentificar el almacen de la configuración"
            objTemplateField.FieldName = "idConfig"
            objTemplateField.FieldType = "N"
            objTemplateField.isMandatory = True
            objTemplateField.Length = 50
            objTemplateField.Letter = "Configurador Navision | Facturak"
            objTemplateField.Read_Only = False
            objTemplateField.SectionType = "E"
            objTemplateField.TabIndex = 0
            objDatos.Add(objTemplateField)

            ' Each field is filled in on a freshly created object before it is added to the
            ' collection.
            objTemplateField = New CLS_Template_Fields

            objTemplateField.Coord_X = 5
            objTemplateField.Coord_Y = 25
            objTemplateField.Description = "Prueba Directorio"
            objTemplateField.Documentation = "Directorio para archivo de prueba"
            objTemplateField.FieldName = "Prueba Directorio"
            objTemplateField.FieldType = "C"
            objTemplateField.isMandatory = True
            objTemplateField.Length = 50
            objTemplateField.Letter = String.Empty
            objTemplateField.Read_Only = False
            objTemplateField.SectionType = "E"
            objTemplateField.TabIndex = 5
            objDatos.Add(objTemplateField)

            objTemplateField = New CLS_Template_Fields

            objTemplateField.Coord_X = 5
            objTemplateField.Coord_Y = 45
            ' The three stored-procedure fields get procedure names as defaults and are marked
            ' mandatory, so the book always names the procedures used for payment forms, payment
            ' methods and payment terms.
            objTemplateField.DefaultValue = "CA_INTERFAZ_FORMAS"
            objTemplateField.Description = "storeProcedureFormas"
            objTemplateField.Documentation = "Información relacionada a los valores de las formas de pago"
            objTemplateField.FieldName = "Store Procedure Formas"
            objTemplateField.FieldType = "C"
            objTemplateField.isMandatory = True
            objTemplateField.Length = 50
            objTemplateField.Letter = String.Empty
            objTemplateField.Read_Only = False
            objTemplateField.SectionType = "E"
            objTemplateField.TabIndex = 10
            objDatos.Add(objTemplateField)

            objTemplateField = New CLS_Template_Fields

            objTemplateField.Coord_X = 5
            objTemplateField.Coord_Y = 65
            objTemplateField.DefaultValue = "CA_INTERFAZ_METODOS"
            objTemplateField.Description = "storeProcedureMetodos"
            objTemplateField.Documentation = "Información relacionada a los valores de los metodos de pago"
            objTemplateField.FieldName = "Store Procedure Metodos"
            objTemplateField.FieldType = "C"
            objTemplateField.isMandatory = True
            objTemplateField.Length = 50
            objTemplateField.Letter = String.Empty
            objTemplateField.Read_Only = False
            objTemplateField.SectionType = "E"
            objTemplateField.TabIndex = 15
            objDatos.Add(objTemplateField)

            objTemplateField = New CLS_Template_Fields

            objTemplateField.Coord_X = 5
            objTemplateField.Coord_Y = 85
            objTemplateField.DefaultValue = "CA_INTERFAZ_CONDICIONES"
            objTemplateField.Description = "storeProcedureTerminos"
            objTemplateField.Documentation = "Información relacionada a los valores las condiciones de pago"
            objTemplateField.FieldName = "Store Procedure Terminos"
            objTemplateField.FieldType = "C"
            objTemplateField.isMandatory = True
            objTemplateField.Length = 50
            objTemplateField.Letter = String.Empty
            objTemplateField.Read_Only = False
            objTemplateField.SectionType = "E"
            objTemplateField.TabIndex = 20
            objDatos.Add(objTemplateField)

            objTemplateField = New CLS_Template_Fields

            objTemplateField.Coord_X = 5
            objTemplateField.Coord_Y = 105
            objTemplateField.DefaultValue = ""
            objTemplateField.Description = "Sucursal"
            objTemplateField.Documentation = "Informacion relacionada a la sucursal"
            objTemplateField.FieldName = "Sucursal"
            objTemplateField.FieldType = "N"
            objTemplateField.isMandatory = True
            objTemplateField.Length = 50
            objTemplateField.Letter = ""
            objTemplateField.Read_Only = False
            objTemplateField.SectionType = "E"
            objTemplateField.TabIndex = 25
            objDatos.Add(objTemplateField)

            objTemplateField = New CLS_Template_Fields


            objTemplateField.Coord_X = 5
            objTemplateField.Coord_Y = 125


            objTemplateField.DefaultValue = ""
            objTemplateField.Description = "Serie"
            objTemplateField.Documentation = "Informacion relacionada a la Serie"
            objTemplateField.FieldName = "Serie"
            objTemplateField.FieldType = "N"
            objTemplateField.isMandatory = True
            objTemplateField.Length = 50
            objTemplateField.Letter = ""
            objTemplateField.Read_Only = False
            objTemplateField.SectionType = "E"
            objTemplateField.TabIndex = 30
            objDatos.Add(objTemplateField)

            objTemplateField = New CLS_Template_Fields

            objTemplateField.Coord_X = 25
            objTemplateField.Coord_Y = 145
            objTemplateField.Description = "Directorio de Salida"
            ' This copies Description, so it must come after Description is assigned. Otherwise it
            ' would copy the previous value.
            objTemplateField.Documentation = objTemplateField.Description
            objTemplateField.FieldName = "DirectorioSalida"
            objTemplateField.FieldType = "C"
            ' Both directory fields are optional, even though ImportXMLMGARZA builds its
            ' destination path from DirectorioSalida.
            objTemplateField.isMandatory = False
            objTemplateField.Length = 1000
            objTemplateField.Letter = String.Empty
            objTemplateField.Read_Only = False
            objTemplateField.SectionType = "E"
            objTemplateField.TabIndex = 50
            objTemplateField.Width = 500
            objDatos.Add(objTemplateField)

            objTemplateField = New CLS_Template_Fields

            objTemplateField.Coord_X = 25
            objTemplateField.Coord_Y = 165
            objTemplateField.Description = "Directorio de Entrada"
            objTemplateField.Documentation = objTemplateField.Description
            objTemplateField.FieldName = "DirectorioEntrada"
            objTemplateField.FieldType = "C"
            objTemplateField.isMandatory = False
            objTemplateField.Length = 1000
            objTemplateField.Letter = String.Empty
            objTemplateField.Read_Only = False
            objTemplateField.SectionType = "E"
            objTemplateField.TabIndex = 50
            objTemplateField.Width = 500
            objDatos.Add(objTemplateField)

            Return objDatos

        Catch ex As Exception
            Dim errorMessage As String = "Ocurrió un error al consolidar el objeto Libro [NavisionCfg].  Mensaje: {0}"
            errorMessage = String.Format(errorMessage, ex.Message)
            Console.WriteLine(errorMessage)
            Throw New Exception(errorMessage)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same book settings as the other builder; only the name, the description and the
    ''' field set differ.
    ''' </summary>
    Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try

            'Declaración del Libro
            Dim _Programa As String
            Dim eC_BookInfo As New CO_ENT.CLS_BookInfo
            Dim elTemplate As New CLS_Template


            _Programa = "Contabilidad"

            'Cargar información general del Libro
            eC_BookInfo.ActualFolio = 1
            eC_BookInfo.InitialFolio = 1
            eC_BookInfo.LastUser = [GLOBAL].gUsuario.Login
            eC_BookInfo.Name = BookName
            eC_BookInfo.Description = "Datos para la importación de facturas generadas por Navision"
            eC_BookInfo.Status = CO_ENT.CLS_BookInfo.eStatus.Active

            'Fields del template del sistema
            elTemplate.Description = BookName
            elTemplate.Fields = GetFieldCollectionStructure()

            'Obtener un Objeto Libro con su estructura
            Return New CLS_BookStructure(AssemblyName, eC_BookInfo, _Programa, elTemplate)

        Catch ex As Exception
            ' Any error from GetFieldCollectionStructure arrives here already wrapped, so its
            ' message gains a second "[NavisionCfg]" prefix.
            Dim errorMessage As String = "Ocurrió un error al consolidar el objeto Libro [NavisionCfg].  Mensaje: {0}"
            errorMessage = String.Format(errorMessage, ex.Message)
            Console.WriteLine(errorMessage)
            Throw New Exception(errorMessage)
        End Try
    End Function

    Function GetDocumentId() As Integer

        Dim objData As New CLS_XMLNavisionDAO
        Return objData.GetDocumentId
    End Function

    ''' <summary>
    ''' Creates a new DAO on every call, keeps it in _dao and returns its NavisionConfiguration.
    ''' </summary>
    Public Function LoadGeneralConfiguracion() As CLS_XMLNavisionInfo
        _dao = New CLS_XMLNavisionDAO

        Return _dao.NavisionConfiguration
    End Function

    ''' <summary>
    ''' The caller supplies the configuration, normally from LoadGeneralConfiguracion. Payment form,
    ''' terms and method, the branch (Sucursal), the series (Serie) and DirectorioSalida come from
    ''' that configuration. Currency, invoice number and order number come from the first header
    ''' row, and the line items come from the detail table.
    ''' </summary>
    Public Sub ImportXMLMGARZA(fileInfo As FileInfo, NavisionConfigInfo As CLS_XMLNavisionInfo)
        Dim dtHeader As DataTable = New DataTable
        Dim dtDetail As DataTable = New DataTable
        Dim operacion As New CLS_OperacionInfo
        Dim opeDet As CLS_OperacionDetalleInfo
        Dim dataSetNavision As DataSet
        Dim DirectorioEntrada As String
        Try
            ' A missing or zero-length file is not read. dtHeader then stays an empty table, so
            ' reading Rows(0) below throws and control goes to the Catch block.
            If fileInfo IsNot Nothing AndAlso fileInfo.Length > 0 Then
                Dim archivo As FileInfo = New FileInfo(fileInfo.FullName)
                dataSetNavision = New DataSet
                ' InferTypedSchema gives the columns types inferred from their contents, so values
                ' such as Cantidad can arrive typed as numbers and not as text.
                dataSetNavision.ReadXml(archivo.FullName, XmlReadMode.InferTypedSchema)

                If dataSetNavision IsNot Nothing Then
                    If (dataSetNavision.Tables.Count > 0) Then
                        ' Tables("...") returns Nothing when the XML has no element of that name.
                        ' A missing "Detalle" is caught by the check before the detail loop.
                        Dim dtHeaderClaveFormatoFactura = dataSetNavision.Tables("Cabecera")
                        Dim dtDetailClaveFormatoFactura = dataSetNavision.Tables("Detalle")
                        dtHeader = dtHeaderClaveFormatoFactura
                        dtDetail = dtDetailClaveFormatoFactura
                    End If
                End If
            End If


            'Asignar manualmente los datos de configuracion leídos
            operacion.FechaFactura = Now
            operacion.FormaPago = NavisionConfigInfo.FormaPago
            operacion.CondicionesPago = NavisionConfigInfo.CondicionesPago
            operacion.MetodoPago = NavisionConfigInfo.MetodoPago
            ' Only the first header row is read; any further header rows are ignored.
            operacion.Moneda = dtHeader.Rows(0)("Moneda".ToString)
            operacion.Paridad = 1
            operacion.NumeroControl = dtHeader.Rows(0)("NumFact").ToString
            operacion.NumeroOrden = dtHeader.Rows(0)("NumOrden").ToString
            ' The voucher type is looked up by key "FA", and its Descripcion is then set to "FA"
            ' on the returned object.
            operacion.TipoComprobante = New CLS_TipoComprobanteBAL().GetTipoComprobanteByClave("FA")
            operacion.TipoComprobante.Descripcion = "FA"
            operacion.Sucursal = New CLS_SucursalBAL().GetSucursal(NavisionConfigInfo.Sucursal)
            operacion.Serie = New CLS_SerieBAL().GetSeriesBySerie(NavisionConfigInfo.Serie)
            ' ExpedidoEn and Sucursal refer to the same object, the one returned for the
            ' configured branch.
            operacion.ExpedidoEn = operacion.Sucursal
            ' The source file name is stored with the operation.
            operacion.Observaciones1 = fileInfo.Name



            ' Cleared so that the Subtotal accumulated below counts only this file's lines.
            operacion.Detalle.Clear()
            If dtDetail IsNot Nothing AndAlso dtDetail.Rows.Count > 0 Then
                For Each rowDetail As DataRow In dtDetail.Rows

                    opeDet = New CLS_OperacionDetalleInfo()
                    opeDet.Cantidad = rowDetail("Cantidad")
                    opeDet.Descripcion = String.Format("{0} {1}", rowDetail("ClaveProducto"), rowDetail("Descripcion"))
                    opeDet.ValorUnitario = rowDetail("ValorUnitario")
                    ' For example, Cantidad 3 and ValorUnitario 20 give Importe 60.
                    opeDet.Importe = opeDet.Cantidad * opeDet.ValorUnitario
                    opeDet.Unidades = "Unidad"
                    operacion.Detalle.Add(opeDet)

                    operacion.Subtotal += opeDet.Importe
                    ' Tax stays 0, so TotalImporte equals Subtotal. For example, lines with
                    ' Cantidad 1 and ValorUnitario 100 and 50 give Subtotal 150 and TotalImporte 150.
                    operacion.TotalIva = 0
                Next
            Else
                'Si no hay detalle, entonces mostrar un mensaje y no continuar con el proceso

                MessageBox.Show(String.Format("El archivo {0} no tiene información en su detalle de conceptos. Verifique por favor.", fileInfo.FullName))
                ' Leaving here saves nothing and leaves the file where it is, so it can be
                ' corrected and imported again.
                Return
            End If

            operacion.TotalImporte = operacion.Subtotal + operacion.TotalIva
            ' The operation is stored under the book of the series it was numbered in.
            operacion.BookId = operacion.Serie.BookId

            'Insertar en la BD la operacion que contiene la factura
            Dim operacionBAL As New CLS_OperacionBAL
            ' Saving happens before any file is moved. If Save throws, the file does not go to the
            ' destination folder; the Catch block handles it.
            operacionBAL.Save(operacion.Serie, operacion)
            ' The folder name is the result of mod_path_ on DirectorioSalida, followed by the
            ' current date formatted with CRF_AÑOMES, a hyphen and the series name. For series "A"
            ' that is "…-A".
            DirectorioEntrada = $"{mod_path_(NavisionConfigInfo.DirectorioSalida)}{Format(Now, CRF_AÑOMES)}-{operacion.Serie.Serie}"

            If Not Directory.Exists(DirectorioEntrada) Then
                Directory.CreateDirectory(DirectorioEntrada)
            End If
            Dim pathDestino As String = Path.Combine(DirectorioEntrada, fileInfo.Name)
            ' File.Move throws when its destination already exists, so a file of the same name
            ' already in this folder is deleted first.
            If File.Exists(pathDestino) Then
                File.Delete(pathDestino)
            End If

            File.Move(fileInfo.FullName, $"{mod_path_(DirectorioEntrada)}{fileInfo.Name}")

        Catch ex As Exception
            ' fileInfo.Name is used here, so this message assumes a file object was passed in.
            Dim msg As String = $"Ocurrio un error al importar el archivo {fileInfo.Name}: {ex.Message}"
            ex = New CoreException(ex.Message, msg)
            ' This helper receives the file name and the configured DirectorioSalida path. No
            ' exception leaves the method; the failure is reported only through SetNewMensaje.
            CoreException.CoreException_MoverArchivosImportacion_AError(fileInfo.Name, $"{mod_path_(NavisionConfigInfo.DirectorioSalida)}")
            MOD_Interfase.SetNewMensaje(msg)
        End Try


    End Sub
End Class
End Namespace
