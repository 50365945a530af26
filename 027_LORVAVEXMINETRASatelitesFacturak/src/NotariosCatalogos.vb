Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

''' <summary>
''' The notaries' complement help books beside NotariosPaises and TipoInmuebleEnajenante: each a
''' module book of key and description, seeded once with its SAT catalogue, and its help.
''' </summary>
Public MustInherit Class NotariosCatalogo
    Private Const BookVersion As String = "2010.v.1.01"
    Private Const KeyField As String = "Clave"
    Private Const DescriptionField As String = "Descripcion"

    Public ReadOnly Property m_BookName As String
        Get
            Return Me.GetType().Name
        End Get
    End Property

    ''' <summary>The catalogue's rows: key and description.</summary>
    Protected MustOverride ReadOnly Property Registros As String()()

    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Return DefaultBookStructure.Build(AssemblyName, m_BookName, m_BookName, BookVersion, m_BookName, {
            (KeyField, KeyField, CLS_Template_Fields.TYPE_String, 10, True),
            (DescriptionField, DescriptionField, CLS_Template_Fields.TYPE_String, 100, False)})
    End Function

    ''' <summary>Seeds the catalogue into the book while its table is empty, so repeated calls add nothing.</summary>
    Public Function FillHelpBook() As Boolean
        Dim Book As New CLS_BookDataset(m_BookName)
        If Book.HeaderTable Is Nothing OrElse Book.HeaderTable.Rows.Count > 0 Then Return False
        For Each Registro As String() In Registros
            Dim Row As DataRow = Book.HeaderTable.NewRow
            Row.Item(KeyField) = Registro(0)
            Row.Item(DescriptionField) = Registro(1)
            Book.HeaderTable.Rows.Add(Row)
        Next
        Book.Update()
        Return True
    End Function

    Public Function GetorCreateHelp() As Integer
        Return DefaultBookStructure.GetOrCreateHelp(m_BookName, "Ayuda " & m_BookName, KeyField, DescriptionField)
    End Function
End Class

''' <summary>The federal entities (SAT catalogue of the notaries' complement).</summary>
Public Class EntidadesFederativas
    Inherits NotariosCatalogo

    Protected Overrides ReadOnly Property Registros As String()()
        Get
            Return {({"01", "Aguascalientes"}), ({"02", "Baja California"}), ({"03", "Baja California Sur"}), ({"04", "Campeche"}),
                    ({"05", "Coahuila de Zaragoza"}), ({"06", "Colima"}), ({"07", "Chiapas"}), ({"08", "Chihuahua"}),
                    ({"09", "Ciudad de México"}), ({"10", "Durango"}), ({"11", "Guanajuato"}), ({"12", "Guerrero"}),
                    ({"13", "Hidalgo"}), ({"14", "Jalisco"}), ({"15", "México"}), ({"16", "Michoacán de Ocampo"}),
                    ({"17", "Morelos"}), ({"18", "Nayarit"}), ({"19", "Nuevo León"}), ({"20", "Oaxaca"}),
                    ({"21", "Puebla"}), ({"22", "Querétaro"}), ({"23", "Quintana Roo"}), ({"24", "San Luis Potosí"}),
                    ({"25", "Sinaloa"}), ({"26", "Sonora"}), ({"27", "Tabasco"}), ({"28", "Tamaulipas"}),
                    ({"29", "Tlaxcala"}), ({"30", "Veracruz de Ignacio de la Llave"}), ({"31", "Yucatán"}), ({"32", "Zacatecas"})}
        End Get
    End Property
End Class

''' <summary>Whether a seller or buyer holds the property in co-ownership or conjugal partnership.</summary>
Public Class EnajenanteYAdquirientes
    Inherits NotariosCatalogo

    Protected Overrides ReadOnly Property Registros As String()()
        Get
            Return {({"Si", "Sí"}), ({"No", "No"})}
        End Get
    End Property
End Class
