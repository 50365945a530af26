' Reads the foreign-trade complement of a version 3.3 Comprobante and turns it into a list of
' CLS_ComercioExteriorInfo objects. GetComercioExterior walks the raw XmlElement nodes in
' Complemento.Any and keeps only those named cce11:ComercioExterior. From each it copies the root
' attributes, then the Emisor, Receptor and Destinatario data with their addresses, then the goods
' lines with their specific descriptions, onto late-bound holder objects. The holders are created
' once per call, before the element loop, so every matching element writes into the same
' instances. An empty list is returned when the complement has no nodes or none of them match.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports System.Data.OracleClient
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.Negocio
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports LORVAVEX.Comprobantes.CFD.Version_3_3
Imports System.Security.Cryptography.Pkcs
Imports LORVAVEX.Comprobantes.CFD
Imports LORVAVEX.Comprobantes.CFD.Version_3_3.Comprobante
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.Common.TipoCartaPorte

Namespace Data
Partial Public Class CLS_gMaestraDAL


    ''' <summary>
    ''' Comprobante and its Complemento must not be Nothing, because Complemento.Any is read without
    ''' checking them; a Nothing at either level raises NullReferenceException before any parsing
    ''' starts.
    ''' </summary>
    Public Function GetComercioExterior(ByVal Comprobante As Comprobante) As List(Of CLS_ComercioExteriorInfo)
        ' The holders are declared As Object, so every property access below is late bound. This
        ' compiles only with Option Strict Off, and a misspelled or absent property fails only at
        ' run time, with a MissingMemberException.
        Dim Emisor As Object = New EntityObjects.Complementos.CLS_Emisor
        Dim Receptor As Object = New EntityObjects.Complementos.CLS_Receptor
        Dim Destinatario As Object = New CLS_Destinatario
        Dim Propietario As Object = New CLS_Propietario
        ' Created once for the whole call rather than once per matching element. If two
        ' cce11:ComercioExterior nodes were present, both would fill this same object, the same
        ' reference would be added to the list twice, and Mercancias would gather goods from both.
        Dim DatosComercioExterior As Object = New CLS_ComercioExteriorInfo
        Dim ListaDatosComercioExterior As New List(Of CLS_ComercioExteriorInfo)


        ' Together with the Count check, this guards the loop. When Any is Nothing or empty,
        ' control falls straight through to return the empty list.
        If Comprobante.Complemento.Any IsNot Nothing Then
            If Comprobante.Complemento.Any.Count > 0 Then
                For Each Elemento As Xml.XmlElement In Comprobante.Complemento.Any
                    Dim Nodo As Xml.XmlElement = Elemento
                    ' The match is on the exact qualified name, so the prefix must be cce11. The
                    ' same element bound to a different prefix is skipped, as is any other
                    ' complement node.
                    If Nodo.Name <> "cce11:ComercioExterior" Then Continue For
                    Dim Mercancia As New CLS_Mercancia
                    Dim DescripcionEspecifica As New CLS_DescripcionEspecifica


                    ' Attribute names are lowered before matching, so TipoOperacion and
                    ' tipooperacion land in the same case. Attributes not listed, such as
                    ' namespace declarations, are silently ignored.
                    For Each Atributo As XmlAttribute In Nodo.Attributes
                        Select Case Atributo.Name.ToLower
                            Case "tipooperacion"
                                ' Convert.ToInt32 throws FormatException on non-numeric or empty
                                ' text, which aborts the whole call. For example,
                                ' TipoOperacion="2" stores 2.
                                DatosComercioExterior.TipoOperacion = Convert.ToInt32(Atributo.Value)
                            Case "clavedepedimento"
                                DatosComercioExterior.ClaveDePedimento = Atributo.Value
                            Case "certificadoorigen"
                                DatosComercioExterior.CertificadoOrigen = Atributo.Value
                            Case "numcertificadoorigen"
                                DatosComercioExterior.NumCertificadoOrigen = Atributo.Value
                            Case "numeroexportadorconfiable"
                                DatosComercioExterior.NumeroExportadorConfiable = Atributo.Value
                            Case "incoterm"
                                DatosComercioExterior.INCOTerm = Atributo.Value
                            Case "subdivision"
                                DatosComercioExterior.Subdivision = Convert.ToInt32(Atributo.Value)
                            Case "tipocambiousd"
                                ' Convert.ToDecimal parses with the current culture. "20.1500"
                                ' yields 20.1500 only where the period is the decimal separator;
                                ' the same holds for TotalUSD and the goods amounts.
                                DatosComercioExterior.TipoCambioUSD = Convert.ToDecimal(Atributo.Value)
                            Case "observaciones"
                                DatosComercioExterior.Observaciones = Atributo.Value
                            Case "totalusd"
                                DatosComercioExterior.TotalUSD = Convert.ToDecimal(Atributo.Value)
                            Case "version"
                                DatosComercioExterior.Version = Atributo.Value
                            Case "motivotraslado"
                                DatosComercioExterior.MotivoTraslado = Atributo.Value

                        End Select
                    Next

                    ' GetElementsByTagName searches every descendant by qualified name, not just
                    ' direct children. If several cce11:Emisor elements existed, each later one
                    ' would overwrite the same fields of the one Emisor object.
                    For Each ChildNode As Xml.XmlNode In Nodo.GetElementsByTagName("cce11:Emisor")
                        For Each Atributo As XmlAttribute In ChildNode.Attributes
                            Select Case Atributo.Name.ToLower
                                Case "curp"
                                    Emisor.Curp = Atributo.Value
                            End Select
                        Next
                        ' The reference is attached before the address is read. Because it is the
                        ' same object, the Domicilio values filled in afterwards still show
                        ' through DatosComercioExterior.Emisor. If no cce11:Emisor element exists,
                        ' this assignment never runs.
                        DatosComercioExterior.Emisor = Emisor

                        ' Only direct children are scanned for the address, unlike the descendant
                        ' search used to find the Emisor itself.
                        For Each ChildNode2 As Xml.XmlNode In ChildNode.ChildNodes
                            If ChildNode2.Name = "cce11:Domicilio" Then
                                For Each Atributos As XmlAttribute In ChildNode2.Attributes

                                    Select Case Atributos.Name.ToLower
                                        Case "calle"
                                            ' Writes go through Emisor.Domicilio, so the
                                            ' constructed issuer object must already expose a
                                            ' non-Nothing Domicilio; otherwise the first address
                                            ' attribute raises NullReferenceException.
                                            Emisor.Domicilio.Calle = Atributos.Value
                                        Case "numeroexterior"
                                            Emisor.Domicilio.NumeroExterior = Atributos.Value
                                        Case "numerointerior"
                                            Emisor.Domicilio.NumeroInterior = Atributos.Value
                                        Case "colonia"
                                            Emisor.Domicilio.Colonia = Atributos.Value
                                        Case "municipio"
                                            Emisor.Domicilio.Municipio = Atributos.Value
                                        Case "localidad"
                                            Emisor.Domicilio.Localidad = Atributos.Value
                                        Case "referencia"
                                            Emisor.Domicilio.Referencia = Atributos.Value
                                        Case "estado"
                                            Emisor.Domicilio.Estado = Atributos.Value
                                        Case "pais"
                                            Emisor.Domicilio.Pais = Atributos.Value
                                        Case "codigopostal"
                                            Emisor.Domicilio.CodigoPostal = Atributos.Value
                                    End Select
                                Next
                            End If
                        Next
                    Next


                    'PROPIETARIO
                    For Each ChildNode As Xml.XmlNode In Nodo.GetElementsByTagName("cce11:Propietario")
                        For Each Atributo As XmlAttribute In ChildNode.Attributes
                            Select Case Atributo.Name.ToLower
                                Case "numregidtrib"
                                    Propietario.NumeroRegistroIdentidadTributaria = Atributo.Value
                                Case "residenciafiscal"
                                    Propietario.ResidenciaFiscal = Atributo.Value
                            End Select
                        Next
                    Next

                    'RECEPTOR
                    For Each ChildNode As Xml.XmlNode In Nodo.GetElementsByTagName("cce11:Receptor")

                        ' The Receptor reads CURP and the foreign tax id. Here the id goes into a
                        ' property named NumRegIdTrib, whereas Destinatario uses
                        ' NumeroRegistroIdentidadTributaria.
                        For Each Atributo As XmlAttribute In ChildNode.Attributes
                            Select Case Atributo.Name.ToLower
                                Case "curp"
                                    Receptor.Curp = Atributo.Value
                                Case "numregidtrib"
                                    Receptor.NumRegIdTrib = Atributo.Value
                            End Select
                        Next
                        ' As with the issuer, the receiver is attached before its address is read,
                        ' so later address writes remain visible through the list entry.
                        DatosComercioExterior.Receptor = Receptor

                        For Each ChildNode2 As Xml.XmlNode In ChildNode.ChildNodes
                            If ChildNode2.Name = "cce11:Domicilio" Then
                                For Each Atributos As XmlAttribute In ChildNode2.Attributes

                                    Select Case Atributos.Name.ToLower
                                        Case "calle"
                                            Receptor.Domicilio.Calle = Atributos.Value
                                        Case "numeroexterior"
                                            Receptor.Domicilio.NumeroExterior = Atributos.Value
                                        Case "numerointerior"
                                            Receptor.Domicilio.NumeroInterior = Atributos.Value
                                        Case "colonia"
                                            Receptor.Domicilio.Colonia = Atributos.Value
                                        Case "municipio"
                                            Receptor.Domicilio.Municipio = Atributos.Value
                                        Case "localidad"
                                            Receptor.Domicilio.Localidad = Atributos.Value
                                        Case "referencia"
                                            Receptor.Domicilio.Referencia = Atributos.Value
                                        Case "estado"
                                            Receptor.Domicilio.Estado = Atributos.Value
                                        Case "pais"
                                            Receptor.Domicilio.Pais = Atributos.Value
                                        Case "codigopostal"
                                            Receptor.Domicilio.CodigoPostal = Atributos.Value
                                    End Select
                                Next
                            End If
                        Next
                    Next

                    'DESTINATARIO
                    For Each ChildNode As Xml.XmlNode In Nodo.GetElementsByTagName("cce11:Destinatario")

                        ' Destinatario reads four identity attributes, including Rfc and Nombre,
                        ' which the Emisor and Receptor branches do not read.
                        For Each Atributo As XmlAttribute In ChildNode.Attributes
                            Select Case Atributo.Name.ToLower
                                Case "curp"
                                    Destinatario.Curp = Atributo.Value
                                Case "numregidtrib"
                                    Destinatario.NumeroRegistroIdentidadTributaria = Atributo.Value
                                Case "rfc"
                                    Destinatario.Rfc = Atributo.Value
                                Case "nombre"
                                    Destinatario.Nombre = Atributo.Value
                            End Select
                        Next

                        ' As with the other parties, the address is looked for only among the
                        ' direct children of the destination element.
                        For Each ChildNode2 As Xml.XmlNode In ChildNode.ChildNodes
                            If ChildNode2.Name = "cce11:Domicilio" Then
                                For Each Atributos As XmlAttribute In ChildNode2.Attributes


                                    Select Case Atributos.Name.ToLower
                                        Case "calle"
                                            Destinatario.Domicilio.Calle = Atributos.Value
                                        Case "numeroexterior"
                                            Destinatario.Domicilio.NumeroExterior = Atributos.Value
                                        Case "numerointerior"
                                            Destinatario.Domicilio.NumeroInterior = Atributos.Value
                                        Case "colonia"
                                            Destinatario.Domicilio.Colonia = Atributos.Value
                                        Case "municipio"
                                            Destinatario.Domicilio.Municipio = Atributos.Value
                                        Case "localidad"
                                            Destinatario.Domicilio.Localidad = Atributos.Value
                                        Case "referencia"
                                            Destinatario.Domicilio.Referencia = Atributos.Value
                                        Case "estado"
                                            Destinatario.Domicilio.Estado = Atributos.Value
                                        Case "pais"
                                            Destinatario.Domicilio.Pais = Atributos.Value
                                        Case "codigopostal"
                                            Destinatario.Domicilio.CodigoPostal = Atributos.Value
                                    End Select
                                    ' The destination is attached inside the address attribute
                                    ' loop. It reaches DatosComercioExterior only when it has a
                                    ' cce11:Domicilio child with at least one attribute; identity
                                    ' attributes alone do not attach it.
                                    If Destinatario IsNot Nothing Then DatosComercioExterior.Destinatario = Destinatario
                                Next
                            End If
                        Next
                    Next

                    'MERCANCÍAS
                    For Each ChildNode As Xml.XmlNode In Nodo.GetElementsByTagName("cce11:Mercancia")
                        ' A fresh instance per goods element keeps each line separate. Reusing one
                        ' object would make every Mercancias entry point to the last goods line
                        ' read.
                        Mercancia = New CLS_Mercancia
                        For Each Atributo As XmlAttribute In ChildNode.Attributes
                            Select Case Atributo.Name.ToLower
                                Case "noidentificacion"
                                    Mercancia.NoIdentificacion = Atributo.Value
                                Case "fraccionarancelaria"
                                    Mercancia.FraccionArancelaria = Atributo.Value
                                Case "cantidadaduana"
                                    ' CantidadAduana, ValorUnitarioAduana and ValorDolares are
                                    ' parsed as Decimal. An empty or malformed value throws
                                    ' FormatException instead of leaving the field unset.
                                    Mercancia.CantidadAduana = Convert.ToDecimal(Atributo.Value)
                                Case "unidadaduana"
                                    Mercancia.UnidadAduana = Atributo.Value
                                Case "valorunitarioaduana"
                                    Mercancia.ValorUnitarioAduana = Convert.ToDecimal(Atributo.Value)
                                Case "valordolares"
                                    Mercancia.ValorDolares = Convert.ToDecimal(Atributo.Value)
                            End Select
                        Next

                        For Each ChildNode2 As Xml.XmlNode In ChildNode.ChildNodes

                            ' Each cce11:DescripcionesEspecificas child becomes its own entry, so
                            ' one goods line can carry several brand, model and serial
                            ' descriptions, in document order.
                            If ChildNode2.Name = "cce11:DescripcionesEspecificas" Then
                                ' A new description object per child element, for the same reason
                                ' as the new Mercancia per goods element: each added reference
                                ' stays distinct.
                                DescripcionEspecifica = New CLS_DescripcionEspecifica
                                For Each Atributos As XmlAttribute In ChildNode2.Attributes
                                    Select Case Atributos.Name.ToLower
                                        Case "marca"
                                            DescripcionEspecifica.Marca = Atributos.Value
                                        Case "modelo"
                                            DescripcionEspecifica.Modelo = Atributos.Value
                                        Case "submodelo"
                                            DescripcionEspecifica.SubModelo = Atributos.Value
                                        Case "numeroserie"
                                            DescripcionEspecifica.NumeroSerie = Atributos.Value
                                    End Select
                                Next
                                ' Writes through Mercancia.DescripcionesEspecificas, so a new
                                ' CLS_Mercancia must come with that collection already created.
                                Mercancia.DescripcionesEspecificas.Add(DescripcionEspecifica)
                            End If
                        Next
                        ' The goods line is added only after its descriptions are collected. Lines
                        ' appear in Mercancias in the order GetElementsByTagName returns them,
                        ' which is document order.
                        DatosComercioExterior.Mercancias.Add(Mercancia)
                    Next
                    If DatosComercioExterior IsNot Nothing Then
                        ListaDatosComercioExterior.Add(DatosComercioExterior)
                    End If

                Next

            End If
        End If

        ' The returned list is never Nothing. Callers get an empty list when nothing matched and,
        ' otherwise, entries that all refer to the single holder created at the top of the method.
        Return ListaDatosComercioExterior

    End Function


End Class

End Namespace
