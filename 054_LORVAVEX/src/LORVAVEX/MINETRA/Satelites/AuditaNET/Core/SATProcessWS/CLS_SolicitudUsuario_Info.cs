/*
 * Holds one request record that is exchanged through DataContractSerializer: flags, three DateTime
 * values, integer identifiers, strings, a double and four nested enums. Every public data member
 * is a property over a private backing field, and its setter stores the value and calls
 * RaisePropertyChanged only when the new value differs from the stored one, so bound listeners
 * hear about real changes only. ExtensionData keeps any incoming elements this contract does not
 * declare, so they are written back out when the object is serialized again. The enums travel as
 * member names rather than numbers, which ties the wire format to the member spelling.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.SATProcessWS {
    /// <summary>
    /// The contract Name and Namespace set in these attributes, not the CLR class name or C#
    /// namespace, decide the XML element name and namespace, so both must match the peer exactly or
    /// deserialization finds no matching members. Serializable also allows field-based formatter
    /// serialization, which is why the backing fields carry their own NonSerialized and
    /// OptionalField attributes. DebuggerStepThrough makes the debugger step over these accessors
    /// instead of into them.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [global::System.SerializableAttribute()]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Runtime.Serialization.DataContractAttribute(Name="CLS_SolicitudUsuario_Info", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects")]
    public class CLS_SolicitudUsuario_Info : object, System.Runtime.Serialization.IExtensibleDataObject, global::System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// Excluded from formatter-based serialization; under DataContractSerializer this slot is
        /// filled and written through the IExtensibleDataObject interface instead.
        /// </summary>
        [global::System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        /// <summary>
        /// OptionalField on this and every following backing field lets a formatter stream that
        /// lacks the field still deserialize, leaving the field at its default (false here) instead
        /// of failing.
        /// </summary>
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool CFDIField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool CheckCFDIField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool CheckMetadatosField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool CheckSolicitudesSATField;
        
        /// <summary>
        /// An unset or absent value is 0, which is Estatus_Solicitud.Procesando, so a
        /// default-constructed instance already reads as that status.
        /// </summary>
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private CLS_SolicitudUsuario_Info.Estatus_Solicitud EstatusSolicitudField;
        
        /// <summary>
        /// An unset DateTime is DateTime.MinValue. The setter's Equals compares ticks only and
        /// ignores Kind, so assigning the same instant with a different Kind (Local versus Utc) is
        /// treated as no change and raises no event.
        /// </summary>
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime FechaField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime FechaFinalField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime FechaInicialField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private int IdField;
        
        /// <summary>
        /// String backing fields start as null, and nothing in this class replaces null with an
        /// empty string.
        /// </summary>
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string IdInternoField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private int IdProjectField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private int IdRepasoField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsACheckField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string LicenciaField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string MensajeField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool MetadatosField;
        
        /// <summary>
        /// Defaults to 0, Modo_Envio.Usuario, when never set or missing from the stream.
        /// </summary>
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private CLS_SolicitudUsuario_Info.Modo_Envio ModoEnvioField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NombreProyectoField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private int OIDField;
        
        /// <summary>
        /// No range check is applied; any double, including negatives or values above 100, is
        /// stored as given.
        /// </summary>
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private double PorcentajeDescargaField;
        
        /// <summary>
        /// Defaults to 0, Tipo_Comprobante.Emitidos, when never set or missing.
        /// </summary>
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private CLS_SolicitudUsuario_Info.Tipo_Comprobante TipoComprobanteField;
        
        /// <summary>
        /// Defaults to 0, Tipo_Repaso.Semanal, when never set or missing.
        /// </summary>
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private CLS_SolicitudUsuario_Info.Tipo_Repaso TipoRepasoField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string TipoSolicitudField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private int TotalComprobantesField;
        
        /// <summary>
        /// On read, DataContractSerializer puts elements that match no data member here, and on
        /// write it emits them again, so data from a peer with a larger contract survives a round
        /// trip through this type. Browsable(false) keeps it out of property grids.
        /// </summary>
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }

        /// <summary>
        /// DataMember without a Name uses the property name as the element name, and members
        /// without an Order are written in alphabetical order, so renaming a property changes both
        /// its element name and its position in the XML.
        /// </summary>
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public bool CFDI {
            get {
                return this.CFDIField;
            }
            set {
                // Assigning the value already held skips both the store and the notification; for
                // example, setting true twice raises PropertyChanged only on the first call.
                if ((this.CFDIField.Equals(value) != true)) {
                    this.CFDIField = value;
                    this.RaisePropertyChanged("CFDI");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public bool CheckCFDI {
            get {
                return this.CheckCFDIField;
            }
            set {
                if ((this.CheckCFDIField.Equals(value) != true)) {
                    this.CheckCFDIField = value;
                    this.RaisePropertyChanged("CheckCFDI");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public bool CheckMetadatos {
            get {
                return this.CheckMetadatosField;
            }
            set {
                if ((this.CheckMetadatosField.Equals(value) != true)) {
                    this.CheckMetadatosField = value;
                    this.RaisePropertyChanged("CheckMetadatos");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public bool CheckSolicitudesSAT {
            get {
                return this.CheckSolicitudesSATField;
            }
            set {
                if ((this.CheckSolicitudesSATField.Equals(value) != true)) {
                    this.CheckSolicitudesSATField = value;
                    this.RaisePropertyChanged("CheckSolicitudesSAT");
                }
            }
        }
        
        /// <summary>
        /// Equals on an enum compares the underlying values, so only a different member triggers
        /// the store and the event.
        /// </summary>
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public CLS_SolicitudUsuario_Info.Estatus_Solicitud EstatusSolicitud {
            get {
                return this.EstatusSolicitudField;
            }
            set {
                if ((this.EstatusSolicitudField.Equals(value) != true)) {
                    this.EstatusSolicitudField = value;
                    this.RaisePropertyChanged("EstatusSolicitud");
                }
            }
        }
        
        /// <summary>
        /// Change detection uses DateTime.Equals, which compares ticks and ignores Kind.
        /// </summary>
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public System.DateTime Fecha {
            get {
                return this.FechaField;
            }
            set {
                if ((this.FechaField.Equals(value) != true)) {
                    this.FechaField = value;
                    this.RaisePropertyChanged("Fecha");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public System.DateTime FechaFinal {
            get {
                return this.FechaFinalField;
            }
            set {
                if ((this.FechaFinalField.Equals(value) != true)) {
                    this.FechaFinalField = value;
                    this.RaisePropertyChanged("FechaFinal");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public System.DateTime FechaInicial {
            get {
                return this.FechaInicialField;
            }
            set {
                if ((this.FechaInicialField.Equals(value) != true)) {
                    this.FechaInicialField = value;
                    this.RaisePropertyChanged("FechaInicial");
                }
            }
        }
        
        /// <summary>
        /// A plain int with no validation; zero, negative and duplicate identifiers are all
        /// accepted.
        /// </summary>
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public int Id {
            get {
                return this.IdField;
            }
            set {
                if ((this.IdField.Equals(value) != true)) {
                    this.IdField = value;
                    this.RaisePropertyChanged("Id");
                }
            }
        }
        
        /// <summary>
        /// Strings are compared with ReferenceEquals, not by content: a different instance holding
        /// the same text still counts as a change and raises the event, while assigning the same
        /// instance, or null when the field is already null, does not.
        /// </summary>
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string IdInterno {
            get {
                return this.IdInternoField;
            }
            set {
                if ((object.ReferenceEquals(this.IdInternoField, value) != true)) {
                    this.IdInternoField = value;
                    this.RaisePropertyChanged("IdInterno");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public int IdProject {
            get {
                return this.IdProjectField;
            }
            set {
                if ((this.IdProjectField.Equals(value) != true)) {
                    this.IdProjectField = value;
                    this.RaisePropertyChanged("IdProject");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public int IdRepaso {
            get {
                return this.IdRepasoField;
            }
            set {
                if ((this.IdRepasoField.Equals(value) != true)) {
                    this.IdRepasoField = value;
                    this.RaisePropertyChanged("IdRepaso");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsACheck {
            get {
                return this.IsACheckField;
            }
            set {
                if ((this.IsACheckField.Equals(value) != true)) {
                    this.IsACheckField = value;
                    this.RaisePropertyChanged("IsACheck");
                }
            }
        }
        
        /// <summary>
        /// Same reference-based comparison as IdInterno; equal text in a new string instance still
        /// raises PropertyChanged.
        /// </summary>
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string Licencia {
            get {
                return this.LicenciaField;
            }
            set {
                if ((object.ReferenceEquals(this.LicenciaField, value) != true)) {
                    this.LicenciaField = value;
                    this.RaisePropertyChanged("Licencia");
                }
            }
        }
        
        /// <summary>
        /// Reference comparison again, so reassigning an identical message built at run time
        /// notifies listeners each time.
        /// </summary>
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string Mensaje {
            get {
                return this.MensajeField;
            }
            set {
                if ((object.ReferenceEquals(this.MensajeField, value) != true)) {
                    this.MensajeField = value;
                    this.RaisePropertyChanged("Mensaje");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public bool Metadatos {
            get {
                return this.MetadatosField;
            }
            set {
                if ((this.MetadatosField.Equals(value) != true)) {
                    this.MetadatosField = value;
                    this.RaisePropertyChanged("Metadatos");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public CLS_SolicitudUsuario_Info.Modo_Envio ModoEnvio {
            get {
                return this.ModoEnvioField;
            }
            set {
                if ((this.ModoEnvioField.Equals(value) != true)) {
                    this.ModoEnvioField = value;
                    this.RaisePropertyChanged("ModoEnvio");
                }
            }
        }
        
        /// <summary>
        /// Reference comparison; null is allowed and is stored and reported like any other value.
        /// </summary>
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string NombreProyecto {
            get {
                return this.NombreProyectoField;
            }
            set {
                if ((object.ReferenceEquals(this.NombreProyectoField, value) != true)) {
                    this.NombreProyectoField = value;
                    this.RaisePropertyChanged("NombreProyecto");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public int OID {
            get {
                return this.OIDField;
            }
            set {
                if ((this.OIDField.Equals(value) != true)) {
                    this.OIDField = value;
                    this.RaisePropertyChanged("OID");
                }
            }
        }
        
        /// <summary>
        /// double.Equals treats NaN as equal to NaN, so assigning NaN to a field that already holds
        /// NaN raises no second notification, unlike the == operator, which would report a change.
        /// </summary>
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public double PorcentajeDescarga {
            get {
                return this.PorcentajeDescargaField;
            }
            set {
                if ((this.PorcentajeDescargaField.Equals(value) != true)) {
                    this.PorcentajeDescargaField = value;
                    this.RaisePropertyChanged("PorcentajeDescarga");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public CLS_SolicitudUsuario_Info.Tipo_Comprobante TipoComprobante {
            get {
                return this.TipoComprobanteField;
            }
            set {
                if ((this.TipoComprobanteField.Equals(value) != true)) {
                    this.TipoComprobanteField = value;
                    this.RaisePropertyChanged("TipoComprobante");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public CLS_SolicitudUsuario_Info.Tipo_Repaso TipoRepaso {
            get {
                return this.TipoRepasoField;
            }
            set {
                if ((this.TipoRepasoField.Equals(value) != true)) {
                    this.TipoRepasoField = value;
                    this.RaisePropertyChanged("TipoRepaso");
                }
            }
        }
        
        /// <summary>
        /// A free-form string with no check against the enums in this class; any text or null is
        /// stored.
        /// </summary>
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string TipoSolicitud {
            get {
                return this.TipoSolicitudField;
            }
            set {
                if ((object.ReferenceEquals(this.TipoSolicitudField, value) != true)) {
                    this.TipoSolicitudField = value;
                    this.RaisePropertyChanged("TipoSolicitud");
                }
            }
        }
        
        /// <summary>
        /// No range check; a negative count is stored as given.
        /// </summary>
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public int TotalComprobantes {
            get {
                return this.TotalComprobantesField;
            }
            set {
                if ((this.TotalComprobantesField.Equals(value) != true)) {
                    this.TotalComprobantesField = value;
                    this.RaisePropertyChanged("TotalComprobantes");
                }
            }
        }

        /// <summary>
        /// Handlers attached here are called from the property setters with the name of the
        /// property that changed; they are not raised when ExtensionData is set.
        /// </summary>
        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Protected so a derived class can notify for its own properties with the same pattern.
        /// </summary>
        protected void RaisePropertyChanged(string propertyName) {
            // Copying the delegate to a local before the null test means a handler removed on
            // another thread between the test and the call cannot turn the call into a
            // NullReferenceException.
            global::System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                // The property name is passed as a string literal in each setter, so renaming a
                // property also requires updating its literal, or listeners will receive a name
                // that no longer exists.
                propertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
        
        /// <summary>
        /// EnumMember without a Value writes the member name as text, so renaming a member changes
        /// what goes on the wire, while reordering or renumbering does not. Reading a name that is
        /// not listed here makes deserialization fail.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
        [global::System.Runtime.Serialization.DataContractAttribute(Name="CLS_SolicitudUsuario_Info.Estatus_Solicitud", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects")]
        public enum Estatus_Solicitud {
            
            [global::System.Runtime.Serialization.EnumMemberAttribute()]
            Procesando = 0,
            
            [global::System.Runtime.Serialization.EnumMemberAttribute()]
            Detenido = 1,
            
            [global::System.Runtime.Serialization.EnumMemberAttribute()]
            Completado = 2,
            
            /// <summary>
            /// EnEspera is 3 and follows Completado numerically, so numeric comparisons on this
            /// enum do not follow any workflow order the names might suggest.
            /// </summary>
            [global::System.Runtime.Serialization.EnumMemberAttribute()]
            EnEspera = 3,
        }
        
        /// <summary>
        /// Serialized by member name like the other nested enums, under a contract name that
        /// includes the outer class name.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
        [global::System.Runtime.Serialization.DataContractAttribute(Name="CLS_SolicitudUsuario_Info.Tipo_Comprobante", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects")]
        public enum Tipo_Comprobante {
            
            [global::System.Runtime.Serialization.EnumMemberAttribute()]
            Emitidos = 0,
            
            [global::System.Runtime.Serialization.EnumMemberAttribute()]
            Recibidos = 1,
            
            /// <summary>
            /// Emitidos_Recibidos is a separate member with value 2, not a combination of the other
            /// two: the enum has no Flags attribute, and Emitidos | Recibidos is 0 | 1 = 1, which
            /// is Recibidos.
            /// </summary>
            [global::System.Runtime.Serialization.EnumMemberAttribute()]
            Emitidos_Recibidos = 2,
        }
        
        /// <summary>
        /// Serialized by name, so the stored number does not matter to the peer; only the spelling
        /// of each member does.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
        [global::System.Runtime.Serialization.DataContractAttribute(Name="CLS_SolicitudUsuario_Info.Modo_Envio", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects")]
        public enum Modo_Envio {
            
            [global::System.Runtime.Serialization.EnumMemberAttribute()]
            Usuario = 0,
            
            [global::System.Runtime.Serialization.EnumMemberAttribute()]
            ServerZero = 1,
            
            [global::System.Runtime.Serialization.EnumMemberAttribute()]
            AuditaNetService = 2,
        }
        
        /// <summary>
        /// Serialized by name; 0, Semanal, is what an uninitialized TipoRepaso holds.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
        [global::System.Runtime.Serialization.DataContractAttribute(Name="CLS_SolicitudUsuario_Info.Tipo_Repaso", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects")]
        public enum Tipo_Repaso {
            
            [global::System.Runtime.Serialization.EnumMemberAttribute()]
            Semanal = 0,
            
            [global::System.Runtime.Serialization.EnumMemberAttribute()]
            Mensual = 1,
            
            [global::System.Runtime.Serialization.EnumMemberAttribute()]
            Especial = 2,
        }
    }
}
