/*
 * Holds a notary's CURP, NumNotaria, EntidadFederativa and Adscripcion as plain properties.
 * NumNotaria is an int, so it defaults to 0 and cannot keep leading zeros.
 */
namespace CFDLib.Entities.NotariosPublicosEntity
{
    public class DatosNotario
    {
        string cURP;
        int numNotaria;
        string entidadFederativa;
        string adscripcion;

        public string CURP { get => cURP; set => cURP = value; }
        public int NumNotaria { get => numNotaria; set => numNotaria = value; }
        public string EntidadFederativa { get => entidadFederativa; set => entidadFederativa = value; }
        public string Adscripcion { get => adscripcion; set => adscripcion = value; }

    }
}
