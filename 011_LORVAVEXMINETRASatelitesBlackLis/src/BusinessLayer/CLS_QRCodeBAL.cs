using System.Globalization;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using QRCoder;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer
{
    /// <summary>
    /// The QR code that the invoice reports print: the SAT verification text of the CFDI, drawn as
    /// a PNG and kept in the QR code book (CLS_QRCodeDAL) for the report to read.
    /// </summary>
    public class CLS_QRCodeBAL
    {
        private readonly CLS_QRCodeDAL DAL = new CLS_QRCodeDAL();

        public void BuildAndInsertQRCode(int ComprobanteBookId, int ComprobanteId, double Total, double TipoDeCambio, string VersionCFDI,
                                         string Sello, string RFCEmisor, string RFCReceptor, string UUID, int PixelsPerModule,
                                         CLS_Enums_Info.eCFDDirection Direction)
        {
            string text;
            if (VersionCFDI == "3.2")
                text = string.Format("?re={0}&rr={1}&tt={2}&id={3}", RFCEmisor, RFCReceptor, Total.ToString("0000000000.000000", CultureInfo.InvariantCulture), UUID);
            else
                text = string.Format("https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx?id={0}&re={1}&rr={2}&tt={3}&fe={4}", UUID, RFCEmisor, RFCReceptor,
                                     Total.ToString("0.######", CultureInfo.InvariantCulture), (Sello ?? string.Empty).Length > 8 ? Sello.Substring(Sello.Length - 8) : Sello);

            CLS_QRCodeInfo info = new CLS_QRCodeInfo { ComprobanteBookId = ComprobanteBookId, ComprobanteId = ComprobanteId, Direction = Direction };
            using (QRCodeData data = new QRCodeGenerator().CreateQrCode(text, QRCodeGenerator.ECCLevel.M))
                info.QRCode = new PngByteQRCode(data).GetGraphic(PixelsPerModule);

            if (DAL.QRCodeExists(ComprobanteId, ComprobanteBookId, Direction))
                DAL.Update(info);
            else
                DAL.Insert(info);
        }

        public int DeleteQRCode(int BookId, int Id)
        {
            return DAL.DeleteQRCode(BookId, Id);
        }
    }
}
