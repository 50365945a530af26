/*
 * CfdEntity carries one CFD's identifying data, signature values, raw and text XML, approval
 * numbers and an optional TimbreFiscalDigitalEntity. The constructor fills every field except the
 * byte array with a neutral value, so string properties read as empty rather than null on a new
 * instance.
 */
using System;

namespace CFDLib.Entities
{
    public class CfdEntity
    {
        string strSerie;
        long lngFolio;
        DateTime dtFecha;
        string strCadenaOriginal;
        string strSello;
        /// <summary>
        /// The constructor does not set this field, so Xml is null on a new instance while CFDXML
        /// starts empty; nothing here keeps the two XML forms in step.
        /// </summary>
        byte[] bytXml;
        string strNoCertificado;
        string strCFDXML;

        int intApprovalNumber;
        int intApprovalYear;
        string version;

        TimbreFiscalDigitalEntity timbreFiscalDigital;

        public CfdEntity()
        {
            strSerie = string.Empty;
            lngFolio = 0;
            // DateTime.MinValue marks a date that has not been assigned yet, so callers can test
            // for it in place of a null.
            dtFecha = DateTime.MinValue;
            strCadenaOriginal = string.Empty;
            strSello = string.Empty;
            strNoCertificado = string.Empty;
            strCFDXML = string.Empty;
            intApprovalNumber = 0;
            intApprovalYear = 0;
            version = string.Empty;
            timbreFiscalDigital = null;
        }
        public string Serie { get => strSerie; set => strSerie = value; }
        public long Folio { get => lngFolio; set => lngFolio = value; }
        public DateTime Fecha { get => dtFecha; set => dtFecha = value; }
        public string CadenaOriginal { get => strCadenaOriginal; set => strCadenaOriginal = value; }
        public string Sello { get => strSello; set => strSello = value; }
        public byte[] Xml { get => bytXml; set => bytXml = value; }
        public string NoCertificado { get => strNoCertificado; set => strNoCertificado = value; }
        public string CFDXML { get => strCFDXML; set => strCFDXML = value; }
        public int ApprovalNumber { get => intApprovalNumber; set => intApprovalNumber = value; }
        public int ApprovalYear { get => intApprovalYear; set => intApprovalYear = value; }
        public string Version { get => version; set => version = value; }
        public TimbreFiscalDigitalEntity TimbreFiscalDigital { get => timbreFiscalDigital; set => timbreFiscalDigital = value; }
    }
}
