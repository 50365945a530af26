' Holds one link between an integrador and a subconjunto, with the subconjunto's name for display,
' plus the column-name constants. The System.ComponentModel attributes control how property grids
' and data binding show each property.
Imports System.ComponentModel

Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_SubConjuntosIntegradorInfo
        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const IntegradorId As String = "IntegradorId"
            Public Const SubconjuntoId As String = "SubconjuntoId"
            Public Const SubconjuntoName As String = "SubconjuntoName"
        End Class

#Region " Propiedades "

        ''' <summary>
        ''' All four properties are ReadOnly for editors, and Browsable(False) hides Id and
        ''' SubconjuntoId, so a grid shows only IntegradorId and the name.
        ''' </summary>
        <Category("Datos")> _
        <Browsable(False)> _
       <[ReadOnly](True)> _
       <Bindable(True)> _
       <DesignOnly(False)> _
        <Description("Indica el...")> _
        Public Property Id As Integer

        <Category("Datos")> _
        <[ReadOnly](True)> _
        <Browsable(True)> _
        <BindableAttribute(True)> _
        <DesignOnly(False)> _
        <Description("Indica el...")> _
        Public Property IntegradorId As Integer

        <Category("Datos")> _
       <[ReadOnly](True)> _
       <Browsable(False)> _
       <Bindable(True)> _
       <DesignOnly(False)> _
        <Description("Indica el...")> _
        Public Property SubconjuntoId As Integer

        ''' <summary>
        ''' A grid labels this property SubConjunto instead of using its property name.
        ''' </summary>
        <Category("Datos")> _
       <[ReadOnly](True)> _
       <Browsable(True)> _
       <Bindable(True)> _
       <DesignOnly(False)> _
        <Description("Indica el...")> _
         <DisplayName("SubConjunto")> _
        Public Property SubconjuntoName As String

#End Region

    End Class
End Namespace
