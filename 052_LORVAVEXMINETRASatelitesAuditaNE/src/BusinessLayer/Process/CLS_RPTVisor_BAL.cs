using System;
using System.Threading;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using SATProcessCore.EntityObjects.Procesos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Process
{
    /// <summary>
    /// The synchronisation of the SAT's viewers of the simplified trust regime (xANC130010): a session on the SAT's
    /// viewers with the company's FIEL (CLS_VisoresSATEndpointBAL) that writes what they show into the viewers' books,
    /// run on a thread of its own, its progress reported through OnCallback.
    /// </summary>
    public class CLS_RPTVisor_BAL
    {
        public delegate void Callback(object sender, CLS_BackgroundResponseInfo e);
        public event Callback OnCallback;

        private readonly CLS_BackgroundCallBack callback = new CLS_BackgroundCallBack();

        public CLS_LorvavexProcess_Info LorvavexProcess { get; set; }

        public CLS_RPTVisor_BAL() : this(null, "")
        {
        }

        public CLS_RPTVisor_BAL(CLS_LorvavexProcess_Info _LorvavexProcess, string IDProcess)
        {
            LorvavexProcess = _LorvavexProcess ?? new CLS_LorvavexProcess_Info();
            if (!string.IsNullOrEmpty(IDProcess)) LorvavexProcess.PROCESSID = IDProcess;
            callback.GralCallBack += (sender, e) => OnCallback?.Invoke(this, e.Response);
        }

        public void SetIsAuto(bool _IsAuto) { LorvavexProcess.ISAUTO = _IsAuto; }
        public void SetWithForm(bool _WithForm) { LorvavexProcess.FORM = _WithForm; }
        public void SetWithServer0(bool _Withserver0) { LorvavexProcess.SERVER0 = _Withserver0; }

        /// <summary>
        /// Queries the viewers of the year Ejercicio (all the years when 0). The session always begins with the FIEL's
        /// login; SessionStarted is whether the form's previous run left one open. SESION reports whether this one
        /// ended well, SHOWERROR why not.
        /// </summary>
        public void StartSyncVisoresSAT(int Ejercicio, bool SessionStarted)
        {
            var thread = new Thread(() =>
            {
                try
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgGral = "Por favor espere...", MssgDet = "Iniciando sesión en los visores del SAT..." });
                    var fiel = new CLS_FielTemporal_BAL().GetFIELInfo();
                    var company = new CLS_CompaniaBAL().GetCompaniaInfo();
                    if (fiel == null || company == null)
                        throw new Exception("Es necesario configurar la FIEL y los datos de la empresa.");
                    var session = new CLS_VisoresSATEndpointBAL { Ejercicio = Ejercicio, RFC = company.Rfc, callback = callback };
                    session.Start(fiel);
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDELOADING" });
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SESION", BoolValue = true });
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWMSSG", MssgGral = "Visores sincronizados." });
                }
                catch (Exception ex)
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDELOADING" });
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWERROR", MssgGral = ex.Message });
                }
            });
            // the session's browser control needs a single-threaded apartment
            callback.RunMethod(thread, CLS_Enums_Info.ApartmentState.STA);
        }
    }
}
