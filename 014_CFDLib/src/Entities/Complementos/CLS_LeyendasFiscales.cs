using System;
using System.Collections.Generic;

namespace CFDLib.Entities.Complementos
{
	/// <summary>
	/// Clase que conteine las propiedades de las leyendas fiscales
	/// </summary>
	public class CLS_Leyenda
	{
		#region ------------ PROPIEDADES ------------
		/// <summary>
		/// Obtiene o establece el valor que indica la normatividad fiscal que se dara como leyenda dentro del documento
		/// </summary>
		public string disposicionFiscal { get; set; }

		/// <summary>
		/// Obtiene o establece el valor que indica el texto de la norma para la leyenda a mostrar
		/// </summary>
		public string norma { get; set; }

		/// <summary>
		/// Obtiene o establece el valor que indica que leyenda se va a mostrar en caso de generarse
		/// </summary>
		public string textoLeyenda { get; set; }
		#endregion
	} //Cierre de la clase CLS_Leyenda

	/// <summary>
	/// Clase que contiene la lista de las leyendas fiscales que se generan a la hora de generar el documento
	/// </summary>
	public class CLS_LeyendasFiscales
	{
		#region ------------- PROPIEDADES -----------------
		/// <summary>
		/// Obtiene o establece el valor que indica la version de las leyendas fiscales
		/// </summary>
		public string Version { get; set; }

		/// <summary>
		/// Obtiene o establece la lista de las leyendas fiscales a generar
		/// </summary>
		public List<CLS_Leyenda> Leyendas { get; set; }
		#endregion
	} //Cierre de la clase CLS_LeyendasFiscales
} //Cierra el espacio de nombres CFDLib.Entities.Complementos
