' The texts of LORVAVEX.MinetraData's resources (Columns, Definition) that the configuration-template
' books use. That assembly is not in the repo; only the texts called here are held.
Namespace Global.LORVAVEX.MinetraData.My.Resources
    ''' <summary>Column captions.</summary>
    Friend Module Columns
        Friend ReadOnly Property BookName As String = "Libro"
        Friend ReadOnly Property BussinessFile As String = "Archivo de Negocio"
        Friend ReadOnly Property Description As String = "Descripción"
        Friend ReadOnly Property Field_label As String = "Etiqueta del Campo"
        Friend ReadOnly Property HasABM As String = "Tiene ABM"
        Friend ReadOnly Property Module_Name As String = "Módulo"
        Friend ReadOnly Property Modulo As String = "Categoría"
        Friend ReadOnly Property ReportName As String = "Nombre del Reporte"
        Friend ReadOnly Property Reports_type As String = "Tipo de Reporte"
        Friend ReadOnly Property SourceType As String = "Tipo de Origen"
        Friend ReadOnly Property SourceValueField As String = "Campo Valor del Origen"
        Friend ReadOnly Property TaskName As String = "Nombre de la Tarea"
    End Module

    ''' <summary>Template field kinds (FieldType) and the combo letter that lets its text be edited.</summary>
    Friend Module Definition
        Friend ReadOnly Property FieldTypeText As String = "TEXT"
        Friend ReadOnly Property FieldTypeCombo As String = "COMBO"
        Friend ReadOnly Property FieldTypeEditableText As String = "E"
    End Module
End Namespace
