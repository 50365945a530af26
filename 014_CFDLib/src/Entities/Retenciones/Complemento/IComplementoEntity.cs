/*
 * Complement objects expose Tipo so holders can tell each one's kind.
 */
using System.CodeDom.Compiler;

namespace CFDLib.Entities.Retenciones.Complemento
{
	public interface IComplementoEntity
	{
		RetencionesEntity.TipoComplementos Tipo
		{
			get;
		}
	}
}
