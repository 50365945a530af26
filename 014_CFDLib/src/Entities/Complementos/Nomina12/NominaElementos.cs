using System.Collections.Generic;

namespace CFDLib.Entities.Complementos.Nomina12
{
	/// <summary>
	/// Clase que contiene la informacion del elemento accionesOTitulos
	/// </summary>
	public class AccionesOTitulosEntity
	{
		#region --------- PROPIEDADES ---------
		/// <summary>
		/// Obtiene o establece el valor que indica el valor que indica el valor 
		/// de mercado de las acciones o títulos
		/// </summary>
		public decimal ValorMercado { get; set; }

		/// <summary>
		/// Obtiene o establece el valor que indica el precio al que se otorgaron 
		/// las acciones o títulos a sus trabajadores
		/// </summary>
		public decimal PrecioAlOtorgarse { get; set; }
		#endregion
	} //Cierre de la AccionesOTitulosEntity

	/// <summary>
	/// Clase que contiene el nodo de compensacion saldos a favor
	/// </summary>
	public class CompensacionSaldosAFavorEntity
	{
		#region ------------- PROPIEDADES --------------
		/// <summary>
		/// Obtiene o establece un valor que indica el importe 
		/// a disminuir por concepto de uno o varios 
		/// saldos a favor de ISR de los trabajadores, 
		/// compensados en el periodo.
		/// </summary>
		public decimal SaldoAFavor { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el 
		/// año de procedencia del saldo a favor de ISR, 
		/// puede obtenerse de cualquiera de los cuatro 
		/// años anteriores a la declaración.
		/// </summary>
		public int Año { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el remanente de la 
		/// disminución de saldos a favor, comprendidos entre el quince y 
		/// diecisiete punto cinco por ciento(15.0 a 17.5), correspondientes 
		/// al mes anterior a la realización del pago.
		/// </summary>
		public decimal RemanenteSalFav { get; set; }
		#endregion
	} //Cierre de la CompensacionSaldosAFavorEntity

	/// <summary>
	/// Clase que contiene los datos de las deducciones
	/// </summary>
	public class DeduccionEntity
	{
		#region ------------- PROPIEDADES ---------------
		/// <summary>
		/// Obtiene o establece un valor que indica el tipo de deducción
		/// </summary>
		public string TipoDeduccion { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica la clave designada por la empleadora
		/// </summary>
		public string Clave { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica 
		/// la explicación del concepto al que corresponde la deducción
		/// </summary>
		public string Concepto { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el importe de la deducción
		/// </summary>
		public decimal Importe { get; set; }
		#endregion
	} //Cierre de la clase DeduccionEntity

	/// <summary>
	/// Clase que contiene los datos del nodo deducciones
	/// </summary>
	public class DeduccionesEntity
	{
		#region --------------- PROPIEDADES ------------------
		/// <summary>
		/// Obtiene o establece un valor que indica 
		/// el total de otros cargos (igual a la suma de los importes gravados y exentos)
		/// </summary>
		public decimal TotalOtrasDeducciones { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el total de impuestos retenidos 
		/// (igual a la suma de los subsidios causados y del ISR causado en el período del trabajador)
		/// </summary>
		public decimal TotalImpuestosRetenidos { get; set; }

		/// <summary>
		/// Obtiene o establece un valorq ue indica 
		/// las deducciones que aplican en el emisor
		/// </summary>
		public List<DeduccionEntity> Deducciones { get; set; }
		#endregion
	} //Cierre de la clase DeduccionesEntity

	/// <summary>
	/// Clase que contiene los datos del nodo emisor
	/// </summary>
	public class EmisorEntity
	{
		#region -------------- PROPIEDADES --------------
		/// <summary>
		/// Obtiene o establece un valor que indica la Clave Única de 
		/// Registro de Población del trabajador
		/// </summary>
		public string Curp { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el registro patronal 
		/// de la empresa ante el IMSS, con el formato indicado en el Anexo 24
		/// </summary>
		public string RegistroPatronal { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el RFC del patrón que 
		/// envía los datos de nómina, en el caso de que el trabajador preste sus 
		/// servicios para una entidad distinta a la que lo contrata
		/// </summary>
		public string RfcPatronOrigen { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el objeto que contiene los datos de la entidad 
		/// de la Secretaría en la que labora el trabajador a través del empleador 
		/// prestador del servicio de nómina
		/// </summary>
		public EntidadSNCFEntity EntidadSNCF { get; set; }
		#endregion
	} //Cierre de la clase EmisorEntity

	/// <summary>
	/// Clase que contiene los datos del nodo EntidadSNCF
	/// </summary>
	public class EntidadSNCFEntity
	{
		#region ---------- PROPIEDADES -----------
		/// <summary>
		/// Obtiene o establece un valor que indica 
		/// si el origen de los recursos corresponde al Presupuesto Federal, 
		/// a recursos Propios de la entidad o a la combinación de ambos. 
		/// Debe coincidir con la clave de origen de los apartados H y 
		/// correspondientes a la jerarquía presupuestaria
		/// </summary>
		public string OrigenRecurso { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica 
		/// el monto de recursos propios de la entidad que se están pagando 
		/// individualizados contablemente al trabajador (gasto 100%).
		/// </summary>
		public decimal MontoRecursoPropio { get; set; }
		#endregion
	} //Cierre de la clase EntidadSNCFEntity

	/// <summary>
	/// Clase que contiene la definicion de horas extras
	/// </summary>
	public class HorasExtraEntity
	{
		#region ------------- PROPIEDADES ------------
		/// <summary>
		/// Obtiene o establece el valor que indica 
		/// el total de horas extras dobles o triples, 
		/// según corresponda, del trabajador.
		/// </summary>
		public int Dias { get; set; }

		/// <summary>
		/// Obtiene o establece el valor que indica el 
		/// tipo de horas extras trabajadas por el trabajador
		/// </summary>
		public string TipoHoras { get; set; }

		/// <summary>
		/// Obtiene o establece el valor que indica 
		/// el número de horas extras trabajadas por el trabajador.
		/// </summary>
		public int HorasExtra { get; set; }

		/// <summary>
		/// Obtiene o establece el valor que indica 
		/// el importe que se pagará al trabajador 
		/// por concepto de horas extraordinarias.
		/// </summary>
		public decimal ImportePagado { get; set; }
		#endregion
	} //Cierre de la clase HorasExtraEntity

	/// <summary>
	/// Clase que contiene la definicion de las incapacidades
	/// </summary>
	public class IncapacidadEntity
	{
		#region ------------- PROPIEDADES ------------
		/// <summary>
		/// Obtiene o establece un valor que indica la cantidad de días que se 
		/// incapacitó al trabajador.
		/// </summary>
		public int DiasIncapacidad { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el tipo de incapacidad
		/// </summary>
		public string TipoIncapacidad { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el importe monetario por 
		/// el que se incapacito al trabajador
		/// </summary>
		public decimal ImporteMonetario { get; set; }
		#endregion
	} //Cierre de la clase IncapacidadEntity
} //Cierra el espacio de nombres CFDLib.Entities.Complementos.Nomina12
