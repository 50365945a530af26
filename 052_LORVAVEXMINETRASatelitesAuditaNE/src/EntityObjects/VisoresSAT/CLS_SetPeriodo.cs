using Newtonsoft.Json;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisoresSAT
{
    /// <summary>
    /// A period of a viewer's reply (setPeriodo of a value set): its name, how many CFDI it holds and the sums of their
    /// amounts and taxes; a sum the reply leaves out stays empty. Keys as the viewer's general reply names them
    /// (namePeriodo, cfdiTotal, sumTotal...).
    /// </summary>
    public class CLS_SetPeriodo
    {
        [JsonProperty("namePeriodo")]
        public string NombrePeriodo { get; set; }
        [JsonProperty("cfdiCancelados")]
        public int CFDICancelados { get; set; }
        [JsonProperty("cfdiVigentes")]
        public int CFDIVigentes { get; set; }
        [JsonProperty("cfdiTotal")]
        public int CFDITotal { get; set; }
        [JsonProperty("sumDescuento")]
        public decimal? SumDescuento { get; set; }
        [JsonProperty("sumImporPagSinImp")]
        public decimal? SumImporPagSinImp { get; set; }
        [JsonProperty("sumImportePagado")]
        public decimal? SumImportePagado { get; set; }
        [JsonProperty("sumIngCobSinImp")]
        public decimal? SumIngCobSinImp { get; set; }
        [JsonProperty("sumRetIEPS")]
        public decimal? SumRetIEPS { get; set; }
        [JsonProperty("sumRetISR")]
        public decimal? SumRetISR { get; set; }
        [JsonProperty("sumRetIVA")]
        public decimal? SumRetIVA { get; set; }
        [JsonProperty("sumRetTotal")]
        public decimal? SumRetTotal { get; set; }
        [JsonProperty("sumSubTotal")]
        public decimal? SumSubTotal { get; set; }
        [JsonProperty("sumSubTotalNeto")]
        public decimal? SumSubTotalNeto { get; set; }
        [JsonProperty("sumTotal")]
        public decimal? SumTotal { get; set; }
        [JsonProperty("sumTrasBaseIVAPODEBI")]
        public decimal? SumTrasBaseIVAPODEBI { get; set; }
        [JsonProperty("sumTrasIEPS")]
        public decimal? SumTrasIEPS { get; set; }
        [JsonProperty("sumTrasIEPSBase")]
        public decimal? SumTrasIEPSBase { get; set; }
        [JsonProperty("sumTrasIVA")]
        public decimal? SumTrasIVA { get; set; }
        [JsonProperty("sumTrasIVAExento")]
        public decimal? SumTrasIVAExento { get; set; }
        [JsonProperty("sumTrasIVANoObjeto")]
        public decimal? SumTrasIVANoObjeto { get; set; }
        [JsonProperty("sumTrasIVATasa08")]
        public decimal? SumTrasIVATasa08 { get; set; }
        [JsonProperty("sumTrasIVATasa16")]
        public decimal? SumTrasIVATasa16 { get; set; }
        [JsonProperty("sumTrasIVATasaBase0")]
        public decimal? SumTrasIVATasaBase0 { get; set; }
        [JsonProperty("sumTrasIVATasaBase08")]
        public decimal? SumTrasIVATasaBase08 { get; set; }
        [JsonProperty("sumTrasIVATasaBase16")]
        public decimal? SumTrasIVATasaBase16 { get; set; }
        [JsonProperty("sumTrasTotal")]
        public decimal? SumTrasTotal { get; set; }
    }
}
