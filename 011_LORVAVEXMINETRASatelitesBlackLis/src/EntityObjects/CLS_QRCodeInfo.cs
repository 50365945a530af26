/*
 * Links raw QR code bytes to a comprobante and its book by id, with a direction, and has no
 * FieldNames map.
 */
namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects
{
    public class CLS_QRCodeInfo {
        #region Properties

        public int Id { get; set; }
        public int ComprobanteId { get; set; }
        public int ComprobanteBookId { get; set; }
        public CLS_Enums_Info.eCFDDirection Direction { get; set; }
        public byte[] QRCode { get; set; }

        #endregion
    }
}
