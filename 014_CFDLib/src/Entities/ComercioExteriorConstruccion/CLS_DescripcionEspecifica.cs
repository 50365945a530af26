/*
 * CLS_DescripcionEspecifica holds four string properties (Marca, Modelo, SubModelo, NumeroSerie)
 * over private fields; with no constructor or checks, each stays null until set.
 */
namespace CFDLib.Entities.ComercioExteriorConstruccion
{
    public class CLS_DescripcionEspecifica
    {
        string strMarca;
        string strModelo;
        string strSubModelo;
        string strNumeroSerie;
        public string Marca { get => strMarca; set => strMarca = value; }
        public string Modelo { get => strModelo; set => strModelo = value; }
        public string SubModelo { get => strSubModelo; set => strSubModelo = value; }
        public string NumeroSerie { get => strNumeroSerie; set => strNumeroSerie = value; }
    }
}
