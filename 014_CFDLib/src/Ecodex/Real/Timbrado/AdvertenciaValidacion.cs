using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.Serialization;

namespace CFDLib.Ecodex.Real.Timbrado
{
    [GeneratedCode("System.Runtime.Serialization", "4.0.0.0")]
    [Serializable]
    [DebuggerStepThrough]
    [DataContract(Name = "AdvertenciaValidacion", Namespace = "http://Ecodex.WS.Model/2011/CFDI")]
    public class AdvertenciaValidacion : IExtensibleDataObject, INotifyPropertyChanged
    {
        [NonSerialized]
        private ExtensionDataObject extensionDataField;

        private string NodoField;

        private string DescripcionField;

        [OptionalField]
        private string AntecedenteField;

        [OptionalField]
        private string SugerenciaField;

        public event PropertyChangedEventHandler PropertyChanged;

        [Browsable(false)]
        public ExtensionDataObject ExtensionData
        {
            get
            {
                return this.extensionDataField;
            }
            set
            {
                this.extensionDataField = value;
            }
        }

        [DataMember(IsRequired = true)]
        public string Nodo
        {
            get
            {
                return this.NodoField;
            }
            set
            {
                if (!object.ReferenceEquals(this.NodoField, value))
                {
                    this.NodoField = value;
                    this.RaisePropertyChanged(h.a(1650504069));
                }
            }
        }

        [DataMember(IsRequired = true, Order = 1)]
        public string Descripcion
        {
            get
            {
                return this.DescripcionField;
            }
            set
            {
                if (!object.ReferenceEquals(this.DescripcionField, value))
                {
                    this.DescripcionField = value;
                    this.RaisePropertyChanged(h.a(1650492046));
                }
            }
        }

        [DataMember(Order = 2)]
        public string Antecedente
        {
            get
            {
                return this.AntecedenteField;
            }
            set
            {
                if (!object.ReferenceEquals(this.AntecedenteField, value))
                {
                    this.AntecedenteField = value;
                    this.RaisePropertyChanged(h.a(1650504176));
                }
            }
        }

        [DataMember(Order = 3)]
        public string Sugerencia
        {
            get
            {
                return this.SugerenciaField;
            }
            set
            {
                if (!object.ReferenceEquals(this.SugerenciaField, value))
                {
                    this.SugerenciaField = value;
                    this.RaisePropertyChanged(h.a(1650504162));
                }
            }
        }

        protected void RaisePropertyChanged(string propertyName)
        {
            PropertyChangedEventHandler propertyChangedEventHandler = this.PropertyChanged;
            if (propertyChangedEventHandler != null)
            {
                propertyChangedEventHandler(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
