using System.Collections.Generic;

namespace CFDLib.Entities.ComercioExteriorConstruccion
{
	/// <summary>
	/// Clase qie contiene la definición de las entidades del sistema 
	/// </summary>
	public class CLS_Mercancia
	{
		#region ------------- PROPIEDADES -------------
		/// <summary>
		/// Obtiene o establece un valor que indica el identificador propio de la mercancía, 
		/// el código SKU, GTIN, EAN u otro.
		/// </summary>
		public string NoIdentificacion { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica la fracción arancelaria de la mercancía
		/// </summary>
		public string FraccionArancelaria { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica la cantidad de mercancía, expresada 
		/// en la unidad de medida de la aduana
		/// </summary>
		public decimal CantidadAduana { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica la unidad de medida de 
		/// comercialización de la mercancía, expresada en la clave 
		/// correspondiente conforme al campo c_UMT del catálogo de unidades 
		/// de medida de Tarifa publicado por el SAT.
		/// </summary>
		public string UnidadAduana { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el valor unitario de la mercancía
		/// </summary>
		public decimal ValorUnitarioAduana { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el valor de la mercancía expresado en dólares
		/// </summary>
		public decimal ValorDolares { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica la descripción adicional de la mercancía
		/// </summary>
		public List<CLS_DescripcionEspecifica> DescripcionesEspecificas { get; set; }
		#endregion
	} //Cierre de la clase CLS_Mercancia

	/// <summary>
	/// Clase que contiene la definción del nodo propietario
	/// </summary>
	public class CLS_Propietario
	{
		#region ------------- PROPIEDADES -------------
		/// <summary>
		/// Obtiene o establece un valor que indica el número de identificación fiscal del receptor del 
		/// documento. En el caso de extranjeros que no cuenten con un 
		/// identificador tributario en su país, se debe registrar el valor 
		/// “XEXX010101000”
		/// </summary>
		public string PropietarioNumRegIdTrib { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el país de residencia para 
		/// efectos fiscales del receptor. Se debe registrar la clave del 
		/// país conforme al catálogo c_Pais publicado en el portal del SAT
		/// </summary>
		public string ResidenciaFiscal { get; set; }
		#endregion
	} //Cierre de la clase CLS_Propietario

	/// <summary>
	/// Clase que contiene la definición del nodo de receptor
	/// </summary>
	public class CLS_Receptor
	{
		#region ------------- PROPIEDADES -------------
		/// <summary>
		/// Obtiene o establece un valor que indica la Clave Única de 
		/// Registro de Población del receptor
		/// </summary>
		public string Curp { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el número de identificación fiscal del receptor del CFDI
		/// </summary>
		public string NumRegIdTrib { get; set; }

		/// <summary>
		/// Obtiene o establece un valor que indica el domicilio 
		/// fiscal del receptor del CFDI
		/// </summary>
		public CLS_Domicilio Domicilio { get; set; }
		#endregion
	} //Cierre de la clase CLS_Receptor
} //Cierra el espacio de nombres CFDLib.Entities.ComercioExteriorConstruccion
