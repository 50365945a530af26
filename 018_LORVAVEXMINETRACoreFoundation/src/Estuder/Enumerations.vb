Namespace Estuder.Enumerations
    ''' <summary>The kinds of ribbon element under the names the satellites' installers give them (the values of CLS_RibbonConfigurationInfo.TipoElemento).</summary>
    Public Enum eRibbonItemType
        Label = EntityObjects.CLS_RibbonConfigurationInfo.TipoElemento.Pagina
        Groups = EntityObjects.CLS_RibbonConfigurationInfo.TipoElemento.Grupo
        Item = EntityObjects.CLS_RibbonConfigurationInfo.TipoElemento.Elemento
    End Enum
End Namespace
