// Stand-in for ThoughtWorks.QRCode.Codec.QRCodeEncoder, written from this project's callers (the QR code of the
// CFDI's SAT verification text that the invoice reports print). The symbol is made by QRCoder.
using System.Drawing;
using QRCoder;

namespace ThoughtWorks.QRCode.Codec
{
    public class QRCodeEncoder
    {
        public enum ERROR_CORRECTION { L, M, Q, H }

        public ERROR_CORRECTION QRCodeErrorCorrect { get; set; } = ERROR_CORRECTION.M;

        /// <summary>The symbol's version (1 to 40); 0 takes the smallest that holds the text.</summary>
        public int QRCodeVersion { get; set; }

        /// <summary>Pixels per module.</summary>
        public int QRCodeScale { get; set; } = 4;

        /// <summary>The QR code of the text, black on white with a quiet zone, in the smallest mode (numeric,
        /// alphanumeric or bytes) that holds the text.</summary>
        public Bitmap Encode(string content)
        {
            var level = (QRCodeGenerator.ECCLevel)System.Enum.Parse(typeof(QRCodeGenerator.ECCLevel), QRCodeErrorCorrect.ToString());
            using (var generator = new QRCodeGenerator())
            using (var data = generator.CreateQrCode(content, level, false, false, QRCodeGenerator.EciMode.Default,
                                                     QRCodeVersion > 0 ? QRCodeVersion : -1))
            using (var code = new QRCoder.QRCode(data))
                return code.GetGraphic(QRCodeScale);
        }
    }
}
