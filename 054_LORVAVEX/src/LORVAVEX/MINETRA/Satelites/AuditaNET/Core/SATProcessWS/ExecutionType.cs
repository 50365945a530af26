/*
 * Lists how often a historical execution is scheduled, from Monthly through Annual, as a data
 * contract exchanged with the SAT process service.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.SATProcessWS {
    
    
    /// <summary>
    /// The contract namespace is one string split with + over two lines; the serializer compares
    /// the joined text, so any edit must keep the joined value intact.
    /// </summary>
    [global::System.Runtime.Serialization.DataContractAttribute(Name="ExecutionType", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects.H" +
        "istorics.Enums")]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    public enum ExecutionType {
        
        /// <summary>
        /// EnumMember has no Value here, so each member is sent by its name and renaming one
        /// changes the value on the wire.
        /// </summary>
        [global::System.Runtime.Serialization.EnumMemberAttribute()]
        Monthly,
        
        [global::System.Runtime.Serialization.EnumMemberAttribute()]
        Bimonthly,
        
        [global::System.Runtime.Serialization.EnumMemberAttribute()]
        Quarterly,
        
        [global::System.Runtime.Serialization.EnumMemberAttribute()]
        ThreeExecutionsPerYear,
        
        [global::System.Runtime.Serialization.EnumMemberAttribute()]
        Semiannual,
        
        [global::System.Runtime.Serialization.EnumMemberAttribute()]
        Annual,
    }
}
