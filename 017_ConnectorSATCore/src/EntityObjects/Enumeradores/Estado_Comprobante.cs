namespace ConnectorSATCore.EntityObjects.Enumeradores
{
    /// <summary>
    /// Which CFDI a request asks for: valid ones, cancelled ones, or all (Todos and
    /// TodosLosEstados send no filter).
    /// </summary>
    public enum Estado_Comprobante
    {
        Todos,
        Vigente,
        Cancelado,
        TodosLosEstados
    }
}
