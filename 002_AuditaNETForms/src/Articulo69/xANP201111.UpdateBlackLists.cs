using System.Drawing;
using System.Windows.Forms;

namespace AuditaNET.Forms.Articulo69
{
    /// <summary>
    /// The members this version of the window calls and that stand in none of its pieces, written from its callers (the
    /// load's offer to run the lists' process, the unattended verification's tray notices), as its sister window
    /// xANP200211 holds them.
    /// </summary>
    public partial class xANP201111
    {
        /// <summary>
        /// The lists' process that the load offers when they were not brought up to date today: the general verification
        /// of article 69 and then of 69-B (as verifyRFCs runs it), the shown article restored at the end.
        /// </summary>
        private void ExecUpdateBlackLists()
        {
            ArticleType shown = CurrentArticle;
            try
            {
                CurrentArticle = ArticleType.Articulo69;
                ValidateGeneralArticulo69();
                CurrentArticle = ArticleType.Articulo69B;
                ValidateGeneralArticulo69B();
            }
            finally
            {
                CurrentArticle = shown;
            }
        }

        /// <summary>Shows a notice of the tray icon for time milliseconds.</summary>
        private void getNotifyIcon(Icon iconBase, string placeHolder, string title, string text, ToolTipIcon iconText, int time)
        {
            VerificationNotifyIcon.Icon = iconBase;
            VerificationNotifyIcon.Text = placeHolder;
            VerificationNotifyIcon.BalloonTipTitle = title;
            VerificationNotifyIcon.BalloonTipIcon = iconText;
            VerificationNotifyIcon.BalloonTipText = text;
            VerificationNotifyIcon.ShowBalloonTip(time);
        }
    }
}
