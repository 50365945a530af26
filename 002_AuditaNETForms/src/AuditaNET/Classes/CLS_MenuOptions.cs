/*
 * Declares a menu option that hands its option key to the base class and holds a background
 * callback, a loading splash and a named pipe client stream.
 */
#region Using Directives
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using System.IO.Pipes;
using System.Windows.Forms;
#endregion Using Directives

namespace AuditaNET.Classes
{
	public partial class CLS_MenuOptions : BaseMenuOptions
	{
		#region Private Members
		private CLS_BackgroundCallBack CallBack;
		private CTRL_LoadingSplash LoadingSplash;
		/// <summary>
		/// Static, so one pipe client stream is shared by every instance of this class.
		/// </summary>
		private static NamedPipeClientStream ClientStream;
		public bool ExistParam = false;

		public const string Server = "ConnectionServer";
		#endregion Private Members

		#region Constructors
		public CLS_MenuOptions(string OptionKey) : base(OptionKey)
		{
		}
		#endregion Constructors
	}
}
