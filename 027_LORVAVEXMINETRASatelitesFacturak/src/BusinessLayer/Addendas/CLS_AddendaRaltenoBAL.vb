' Builds a customer-specific addenda for an invoice. It loads the addenda template XML, fills it
' from a DataSet of invoice data using base-class helpers, and stores the result back as both a
' document and a string. When merging, the base merge runs first, and then the generic namespace
' declaration in the invoice XML is replaced with the customer schema namespace.
Imports CFDLib.Entities
Imports System.IO
Imports System.Xml

Namespace BusinessLayer.Addendas

    ''' <summary>
    ''' Addenda for the Ralteno type. It fills the template from invoice data and writes the
    ''' customer schema namespace into the invoice XML.
    ''' </summary>
    Public Class CLS_AddendaRaltenoBAL

        Inherits CLS_AddendaBAL

        Public Const AddendaTypeCode As String = "Ralteno"

        Public Overrides Sub MergeCfdAndAddenda(CfdInfo As CFDLib.Entities.CfdEntity, Addenda As CLS_AddendaInfo)
            MyBase.MergeCfdAndAddenda(CfdInfo, Addenda)

            ' This runs after the base merge so the replacement sees the merged XML, and it
            ' replaces every occurrence of the resource string.
            CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(My.Resources.CFDNameSpace, "xmlns:RALTENO=""http://www.drarivel.com.mx/addendas/SchemaRalteno""")
        End Sub


        Public Overrides Sub ParseAddendaXml(CfdInfo As CFDLib.Entities.CfdEntity, OperacionInfo As CLS_OperacionInfo, AddendaInfo As CLS_AddendaInfo)
            Try

                Dim Ds As DataSet = GetDataForAddenda(CfdInfo, OperacionInfo, AddendaInfo)

                Dim AddendaXml As New XmlDocument
                Try
                    AddendaXml.LoadXml(AddendaInfo.Addenda)
                Catch exLoad As Exception
                    ' The error includes the raw template text so a malformed addenda can be
                    ' inspected.
                    Throw New Exception(String.Format("{0}: {1}{2}{3}", "Error al cargar la addenda", exLoad.Message, Environment.NewLine, AddendaInfo.Addenda))
                End Try
                Dim XmlRoot As XmlNode = AddendaXml.DocumentElement

                ' Scalar fields are filled before the table sections, and each table call pairs a
                ' container node name with its repeated row name.
                PaserXmlChilds(XmlRoot, Ds)

                ParseXmlTable(XmlRoot, Ds, "NodoDetalle", "Concepto")
                ParseXmlTable(XmlRoot, Ds, "NodoImpuestos", "Impuesto")
                ParseXmlTable(XmlRoot, Ds, "NodoPagos", "Pago")

                ParseXmlTable(XmlRoot, Ds, "NodoPagos", "Pago")

                ParseXmlTable(XmlRoot, Ds, "NodoFacturasRelacionadas", "NodoFacturasRelacionadas")

                AddendaInfo.AddendaXml = AddendaXml
                Dim StrWr As New StringWriter()
                Dim W As XmlWriter = New XmlTextWriter(StrWr)
                AddendaXml.WriteTo(W)
                ' The serialized string overwrites the template, so Addenda and AddendaXml hold
                ' the same content afterwards.
                AddendaInfo.Addenda = StrWr.ToString


            Catch ex As Exception
                Throw ex
            End Try
        End Sub

    End Class
End Namespace
