/*
 * Holds an operation's instrument number, its date and three decimal amounts. Subtotal, IVA and
 * MontoOperacion are stored independently, so setting one never recalculates the others; keeping
 * them consistent is up to the caller.
 */
using System;

namespace CFDLib.Entities.NotariosPublicosEntity
{
    public class DatosOperacion
    {
        int numInstrumentoNotarial;
        DateTime fechaInstNotarial;
        decimal montoOperacion;
        decimal subtotal;
        decimal iVA;
        public int NumInstrumentoNotarial { get => numInstrumentoNotarial; set => numInstrumentoNotarial = value; }
        public DateTime FechaInstNotarial { get => fechaInstNotarial; set => fechaInstNotarial = value; }
        public decimal MontoOperacion { get => montoOperacion; set => montoOperacion = value; }
        public decimal Subtotal { get => subtotal; set => subtotal = value; }
        public decimal IVA { get => iVA; set => iVA = value; }
    }
}
