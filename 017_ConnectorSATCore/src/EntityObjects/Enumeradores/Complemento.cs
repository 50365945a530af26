namespace ConnectorSATCore.EntityObjects.Enumeradores
{
    /// <summary>
    /// Complement filter of a request; Ninguno and Todos send no filter.
    /// </summary>
    public enum Complemento
    {
        Ninguno,
        Todos,
        Nomina11,
        Nomina12
    }
}
