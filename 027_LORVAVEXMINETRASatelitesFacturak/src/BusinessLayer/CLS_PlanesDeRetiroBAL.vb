' Describes the "Planes de retiro" book for the eBook core. GetTemplateFieldCollection builds
' eleven capture fields with their screen positions, types and help text. GetBookStructure wraps
' those fields in a CLS_Template, adds a CLS_BookInfo and a table name, and produces the
' CLS_BookStructure. The class keeps only two fixed string fields, the template version and the
' book name, and the field collection is rebuilt on every call.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
Public Class CLS_PlanesDeRetiroBAL
    ''' <summary>
    ''' Passed unchanged as the template Version in GetBookStructure.
    ''' </summary>
    Private strTemplate As String = "070218"
    ''' <summary>
    ''' Used as the book Name, the HeaderTableName and the template Description. It is a separate
    ''' literal from the one BookName returns, so changing one does not change the other.
    ''' </summary>
    Private strBookName As String = "Planes de retiro"

    ''' <summary>
    ''' Shared, so callers can read the book name without creating an instance.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return "Planes de retiro"
        End Get
    End Property

    ''' <summary>
    ''' Every field shares Length 50, Width 112, SectionType "E" and Read_Only False. The fields are
    ''' added in a different order from their TabIndex values; sorted by TabIndex they run FECHA
    ''' CAPTURA 0, _INITS_CAP 4, RFC 8, FECHA DE_PLAN DE RETIRO 12, VIGENCIA_HASTA 16, PLAN DE
    ''' RETIRO 20, FECHA DE_ESTADO DE CUENTA 24, DESC CUENTA 28, _MONTO_NETO_FACT 32, SUCURSAL 36
    ''' and NUM EMPLEADO 40.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Dim lCollection As New CLS_Template_Field_Collection
        Dim lEntity As CLS_Template_Fields

        ' A hidden capture-date field and the only field with a DefaultValue. The text
        ' "=datetime()" is handed to the template as it stands.
        lEntity = New CLS_Template_Fields() With {
            .Coord_X = 1050,
            .Coord_Y = 14,
            .Description = "FECHA CAPTURA",
            .FieldName = "FECHA CAPTURA",
            .FieldType = "FECHA/HORA",
            .Hide = True,
            .DefaultValue = "=datetime()",
            .Length = 50,
            .SectionType = "E"c,
            .Read_Only = False,
            .TabIndex = 0,
            .Width = 112
            }
        lCollection.Add(lEntity)

        lEntity = New CLS_Template_Fields() With {
            .Coord_X = 119,
            .Coord_Y = 18,
            .Description = "RFC",
            .FieldName = "RFC",
            .FieldType = "CADENA",
            .Documentation = "Con base en el RFC, se buscara la empresa en la tabla de empresas",
            .Hide = False,
            .Length = 50,
            .SectionType = "E"c,
            .Read_Only = False,
            .TabIndex = 8,
            .Width = 112
            }
        lCollection.Add(lEntity)

        ' Description and FieldName differ here: the label is COMPROBANTE while the field name is
        ' PLAN DE RETIRO.
        lEntity = New CLS_Template_Fields() With {
            .Coord_X = 64,
            .Coord_Y = 90,
            .Description = "COMPROBANTE",
            .FieldName = "PLAN DE RETIRO",
            .FieldType = "CADENA",
            .Documentation = "Ingresar manualmente el nombre del plan de retiro",
            .Hide = False,
            .Length = 50,
            .SectionType = "E"c,
            .Read_Only = False,
            .TabIndex = 20,
            .Width = 112
            }
        lCollection.Add(lEntity)

        lEntity = New CLS_Template_Fields() With {
            .Coord_X = 442,
            .Coord_Y = 20,
            .Description = "SUCURSAL",
            .FieldName = "SUCURSAL",
            .FieldType = "CADENA",
            .Documentation = "Con base a la sucursal, se buscara la sucursal en la tabla de sucursales",
            .Hide = False,
            .Length = 50,
            .SectionType = "E"c,
            .Read_Only = False,
            .TabIndex = 36,
            .Width = 112
            }
        lCollection.Add(lEntity)

        ' The second hidden field. Like the other field with Hide = True, it has no Documentation
        ' text, and it sets Letter but no DisplayFormat.
        lEntity = New CLS_Template_Fields() With {
            .Coord_X = 1016,
            .Coord_Y = 33,
            .Description = "INITS CAPTURISTA",
            .FieldName = "_INITS_CAP",
            .FieldType = "TEXTO IAVE",
            .Hide = True,
            .Length = 50,
            .Letter = "_",
            .SectionType = "E"c,
            .Read_Only = False,
            .TabIndex = 4,
            .Width = 112
            }
        lCollection.Add(lEntity)

        ' This field and every later one set both a Letter and the same DisplayFormat
        ' "DD/MM/AAAA".
        lEntity = New CLS_Template_Fields() With {
            .Coord_X = 51,
            .Coord_Y = 42,
            .Description = "FECHA: PLAN DE RETIRO",
            .FieldName = "FECHA DE_PLAN DE RETIRO",
            .FieldType = "TEXTO IAVE",
            .Documentation = "Ingresar una fecha manualmente",
            .Hide = False,
            .Length = 50,
            .Letter = "A",
            .SectionType = "E"c,
            .Read_Only = False,
            .TabIndex = 12,
            .Width = 112,
            .DisplayFormat = "DD/MM/AAAA"
            }
        lCollection.Add(lEntity)

        lEntity = New CLS_Template_Fields() With {
            .Coord_X = 27,
            .Coord_Y = 63,
            .Description = "VIGENCIA HASTA",
            .FieldName = "VIGENCIA_HASTA",
            .FieldType = "TEXTO IAVE",
            .Documentation = "Agregar manualmente la vigencia del plan de retiro.",
            .Hide = False,
            .Length = 50,
            .Letter = "I",
            .SectionType = "E"c,
            .Read_Only = False,
            .TabIndex = 16,
            .Width = 112,
            .DisplayFormat = "DD/MM/AAAA"
            }
        lCollection.Add(lEntity)

        lEntity = New CLS_Template_Fields() With {
          .Coord_X = 42,
          .Coord_Y = 114,
          .Description = "FECHA: ESTADO DE CUENTA",
          .FieldName = "FECHA DE_ESTADO DE CUENTA",
          .FieldType = "TEXTO IAVE",
          .Documentation = "AGREGAR MANUALMENTE la fecha.",
          .Hide = False,
          .Length = 50,
          .Letter = "S",
          .SectionType = "E"c,
          .Read_Only = False,
          .TabIndex = 24,
          .Width = 112,
          .DisplayFormat = "DD/MM/AAAA"
          }
        lCollection.Add(lEntity)

        lEntity = New CLS_Template_Fields() With {
            .Coord_X = 30,
            .Coord_Y = 138,
            .Description = "CUENTA",
            .FieldName = "DESC CUENTA",
            .FieldType = "TEXTO IAVE",
            .Documentation = "Ingresar manualmente CON RENGLONES el contenido del Estado de cuenta.",
            .Hide = False,
            .Length = 50,
            .Letter = "B",
            .SectionType = "E"c,
            .Read_Only = False,
            .TabIndex = 28,
            .Width = 112,
            .DisplayFormat = "DD/MM/AAAA"
            }
        lCollection.Add(lEntity)

        lEntity = New CLS_Template_Fields() With {
            .Coord_X = 55,
            .Coord_Y = 160,
            .Description = "MONTO NETO RECIBO",
            .FieldName = "_MONTO_NETO_FACT",
            .FieldType = "TEXTO IAVE",
            .Documentation = "Ingresar manualmente el Monto neto recibo, ES IMPORTANTE el no usar cierto operadores matemáticos gigapreguntar.",
            .Hide = False,
            .Length = 50,
            .Letter = "_",
            .SectionType = "E"c,
            .Read_Only = False,
            .TabIndex = 32,
            .Width = 112,
            .DisplayFormat = "DD/MM/AAAA"
            }
        lCollection.Add(lEntity)

        lEntity = New CLS_Template_Fields() With {
            .Coord_X = 442,
            .Coord_Y = 44,
            .Description = "NUM EMPLEADO",
            .FieldName = "NUM EMPLEADO",
            .FieldType = "TEXTO IAVE",
            .Documentation = "Ingresar manualmente el número del empleado; en caso de que SEA AUDITOR, no omitir su número de empleado.",
            .Hide = False,
            .Length = 50,
            .Letter = "_",
            .SectionType = "E"c,
            .Read_Only = False,
            .TabIndex = 40,
            .Width = 112,
            .DisplayFormat = "DD/MM/AAAA"
            }
        lCollection.Add(lEntity)

        Return lCollection
    End Function

    ''' <summary>
    ''' assamblyName is passed through unchanged to the CLS_BookStructure constructor, and this
    ''' method does not check it.
    ''' </summary>
    Public Function GetBookStructure(ByVal assamblyName As String) As CLS_BookStructure
        Dim lBookStructure As CLS_BookStructure = Nothing
        Try

            Dim lBookInfo As New CLS_BookInfo()
            ' The book starts with both the initial and the current folio at 1 and with Status 0.
            lBookInfo.ActualFolio = 1
            lBookInfo.InitialFolio = 1
            ' Needs PROCNASA.GLOBAL.gUsuario to be set before the call. Otherwise reading Login
            ' throws, and the Catch below wraps the error.
            lBookInfo.LastUser = PROCNASA.GLOBAL.gUsuario.Login
            lBookInfo.Status = 0
            lBookInfo.Description = "Plan de retiro"
            ' The header table name and the book name both come from strBookName. The separate
            ' table name "PLANES_RETIRO_LORVAVEX" goes to the constructor below.
            lBookInfo.HeaderTableName = strBookName
            lBookInfo.IsForModule = True
            lBookInfo.Name = strBookName

            Dim lBookTemplate As New CLS_Template()
            lBookTemplate.Description = strBookName
            ' Calls GetTemplateFieldCollection, so each book structure gets its own new field
            ' objects.
            lBookTemplate.Fields = GetTemplateFieldCollection()
            lBookTemplate.Version = strTemplate

            ' The constructor arguments are the assembly name, the book info, the table name and
            ' the template, in that order. Only the table name is a literal here.
            lBookStructure = New CLS_BookStructure(assamblyName, lBookInfo, "PLANES_RETIRO_LORVAVEX", lBookTemplate)
        Catch ex As Exception
            ' The original exception is kept as InnerException, and nothing is written to the
            ' console, unlike the permission methods.
            Throw New Exception(String.Format("Error al obtener la estructura del libro 'Planes de retiro': {0}.", ex.Message), ex)
        End Try
        ' Reached only after the constructor succeeded, so the normal path never returns the
        ' initial Nothing.
        Return lBookStructure
    End Function
End Class
End Namespace
