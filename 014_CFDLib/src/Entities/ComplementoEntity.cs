/*
 * Gathers every complement a stamped document can carry into one object, with one settable slot
 * per kind of complement. After construction only the tax stamp slot holds an object; every other
 * slot, each list included, stays null until a caller assigns it. Readers must therefore check for
 * null, and writers must create a list before adding to it. The properties are bare pass-throughs
 * with no checks, so assigning one stores the caller's object or list itself rather than a copy.
 */
using System.Collections.Generic;
using CFDLib.Entities.Complementos;
using CFDLib.Entities.Complementos.Nomina12;
using CFDLib.Entities.NotariosPublicosEntity;

namespace CFDLib.Entities
{
    public class ComplementoEntity
    {
        private ImpuestosLocalesEntity impuestosLocales_Value;
        private TimbreFiscalDigitalEntity timbreFiscalDigital_Value;
        private NominaEntity nominaEntity_Value;
        /// <summary>
        /// Spelled out in full so the element type is the Nomina12 payroll entity, whatever the
        /// unqualified NominaEntity on the field above resolves to.
        /// </summary>
        private List<global::CFDLib.Entities.Complementos.Nomina12.NominaEntity> _nominaEntity12_Value;
        /// <summary>
        /// The global:: prefix stops the type name from being read as the property of the same name
        /// that this class declares.
        /// </summary>
        private global::CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity _notariosPublicosEntity_Value;
        private VehiculoUsadoEntity _vehiculoUsado;
        private VentaVehiculosEntity _ventaVehiculos;
		/// <summary>
		/// These three type names resolve relative to the enclosing CFDLib.Entities namespace.
		/// </summary>
		private List<Servicios_parciales_construccion.CLS_ServiciosParcialesEntity> _servisosParcialesConstruccion;
		private List<ComercioExteriorConstruccion.CLS_ComercioExteriorEntity> _comercioExteriorConstruccion_Value;
		private List<INEConstruccion.CLS_INEEntity> _ineConstruccion_Value;
		private global::CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos _recepcionPagos;
		private CLS_LeyendasFiscales _leyendasFiscales;
		/// <summary>
		/// Holds a single Nomina12 entity, kept apart from the NominaEntity12 list; nothing here
		/// keeps the two in step.
		/// </summary>
		private global::CFDLib.Entities.Complementos.Nomina12.NominaEntity _Nomina12;

		/// <summary>
		/// Complemento lógico que no existe en los esquemas del SAT. Lo hemos recreado para tener sólo un
		///     objeto con el cual trabajar los complementos. Ya en el método "AgregarTimbre" del CLS_Factura
		///     se discriminan los distintos complementos y se les asignan a sus respectivos objetos.
		/// </summary>
		public ComplementoEntity()
        {
            // Created here so TimbreFiscalDigital can be read and filled in without a null check,
            // unlike every other slot.
            TimbreFiscalDigital = new TimbreFiscalDigitalEntity();
        }

        public ImpuestosLocalesEntity ImpuestosLocales
        {
            get { return impuestosLocales_Value; }
            set { impuestosLocales_Value = value; }
        }

        public TimbreFiscalDigitalEntity TimbreFiscalDigital
        {
            get { return timbreFiscalDigital_Value; }
            set { timbreFiscalDigital_Value = value; }
        }

        public NominaEntity NominaEntity
        {
            get { return nominaEntity_Value; }
            set { nominaEntity_Value = value; }
        }

        /// <summary>
        /// Returns the stored list itself, so adding to the result changes this object; it yields
        /// null until a list has been assigned.
        /// </summary>
        public List<global::CFDLib.Entities.Complementos.Nomina12.NominaEntity> NominaEntity12
        {
            get { return _nominaEntity12_Value; }
            set { _nominaEntity12_Value = value; }
        }

        public global::CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity NotariosPublicosEntity
        {
            get { return _notariosPublicosEntity_Value; }
            set { _notariosPublicosEntity_Value = value; }
        }

        public VehiculoUsadoEntity VehiculoUsado
        {
            get { return _vehiculoUsado; }
            set { _vehiculoUsado = value; }
        }

        public VentaVehiculosEntity VentaVehiculos
        {
            get { return _ventaVehiculos; }
            set { _ventaVehiculos = value; }
        }

        public List<Servicios_parciales_construccion.CLS_ServiciosParcialesEntity> ServiciosParcialesContruccion
        {
            get { return _servisosParcialesConstruccion; }
            set { _servisosParcialesConstruccion = value; }
        }

        public List<ComercioExteriorConstruccion.CLS_ComercioExteriorEntity> ComercioExteriorConstruccion
        {
            get { return _comercioExteriorConstruccion_Value; }
            set { _comercioExteriorConstruccion_Value = value; }
        }

        public List<INEConstruccion.CLS_INEEntity> INEConstruccion
        {
            get { return _ineConstruccion_Value; }
            set { _ineConstruccion_Value = value; }
        }

		public global::CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos RecepcionPagos
		{
			get { return _recepcionPagos; }
			set { _recepcionPagos = value; }
		}

		public CLS_LeyendasFiscales LeyendasFiscales
		{
			get { return _leyendasFiscales; }
			set { _leyendasFiscales = value; }
		}

		public global::CFDLib.Entities.Complementos.Nomina12.NominaEntity Nomina12
		{
			get { return _Nomina12; }
			set { _Nomina12 = value; }
		}
	} //Cierre de la clase ComplementoEntity
} //Cierra el espacio de nombres CFDLib.Entities
