/*
 * Runs a document lookup and a document deletion as step-tracked jobs, reporting progress through
 * background events and optionally to a monitoring server. Each constructor fills the process
 * settings, then wires the background callback, then connects to the server when its SERVER0 flag
 * is set. DigitalizacionLN resolves a book id and a client or supplier id from Origen and RFC,
 * then loads the matching documents. DeleteDocument deletes the selected rows and then reloads the
 * same list. Errors gather in ErrorList and HasError, and each job ends with NormalExit and
 * ExitMessage events, or with a status string when no form is used.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.Business.Process;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Digitalizador;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Threading;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process
{
    public class CLS_DigitalizadorBL
    {
        #region Events

        /// <summary>
        /// Signature of the OnCallback event; each handler receives the response info that
        /// BackgroundCallBack forwards.
        /// </summary>
        public delegate void Callback(object sender, CLS_BackgroundResponseInfo e);

        /// <summary>
        /// Handlers added through OnCallback; BackgroundCallBack invokes them only when FORM is
        /// set.
        /// </summary>
        private Callback cb;

        public event Callback OnCallback
        {
            add { cb += value; }
            remove { cb -= value; }
        }

        #endregion Events

        #region Attributes

        /// <summary>
        /// Created by SetThread; every progress and exit event in this class is raised through it,
        /// so SetThread must run before any FireEvent call.
        /// </summary>
        protected CLS_BackgroundCallBack callback;

        /// <summary>
        /// Filled by GetClientOrSupplierData and read by GetListaDocumentos, so the lookup must run
        /// before the document query.
        /// </summary>
        private int IdClientSupplier;
        private int IdBook;

        private CLS_LorvavexProcess_Info _LorvavexProcess;
        private CLS_ServerZeroClient _S0Client;
        private List<string> _ErrorList;
        private CLS_BitacoraControl_LN_Info _BitacoraInfo;
        private bool _HasError;
        private string _strResult;
        private CLS_Enums_Info.OriginType _Origen;
        private string _RFC;
        private CLS_Enums_Info.ArticleType _Articulo;

        /// <summary>
        /// NumeroPaso and DescripcionPaso mark the current step, and an ESTATUS request from the
        /// server reads them back.
        /// </summary>
        public string NumeroPaso = string.Empty;
        public string DescripcionPaso = string.Empty;
        public string ProcessName = string.Empty;

        #endregion Attributes

        #region Ctor
        /// <summary>
        /// Contructor Dafult
        /// </summary>
        public CLS_DigitalizadorBL()
        {
            // Settings come first because ConnectToServer0 reads them, and SetThread comes before
            // the connection because a failed connect calls StopByError, which fires through
            // callback.
            GetProcess(string.Empty);
            SetThread();
            ConnectToServer0();
        }
        /// <summary>
        /// Contructor Dafult
        /// </summary>
        public CLS_DigitalizadorBL(string IDProcess)
        {
            // A non-empty IDProcess both becomes PROCESSID and turns SERVER0 on in GetProcess, so
            // this constructor tries to connect.
            GetProcess(IDProcess);
            SetThread();
            ConnectToServer0();
        }
        /// <summary>
        /// Contructor
        /// </summary>
        public CLS_DigitalizadorBL(CLS_LorvavexProcess_Info _LorvavexProcess, string IDProcess)
        {
            // Copies the given settings, overriding PROCESSID and forcing SERVER0 on when
            // IDProcess is non-empty.
            SetProcess(_LorvavexProcess, IDProcess);
            SetThread();
            ConnectToServer0();
        }
        /// <summary>
        /// Contructor
        /// </summary>
        public CLS_DigitalizadorBL(CLS_LorvavexProcess_Info _LorvavexProcess)
        {
            // Copies the given settings as they are, so SERVER0 decides whether a connection is
            // attempted.
            SetProcess(_LorvavexProcess);
            SetThread();
            ConnectToServer0();
        }
        #endregion Ctor

        #region Properties

        public virtual CLS_LorvavexProcess_Info LorvavexProcess
        {
            get { return _LorvavexProcess; }
            set { _LorvavexProcess = value; }
        }

        public virtual CLS_ServerZeroClient S0Client
        {
            get { return _S0Client; }
            set { _S0Client = value; }
        }

        public List<string> ErrorList
        {
            get { return _ErrorList; }
            set { _ErrorList = value; }
        }

        public CLS_BitacoraControl_LN_Info BitacoraInfo
        {
            get { return _BitacoraInfo; }
            set { _BitacoraInfo = value; }
        }

        public virtual bool HasError
        {
            get { return _HasError; }
            set { _HasError = value; }
        }

        public string strResult
        {
            get { return _strResult; }
            set { _strResult = value; }
        }

        public CLS_Enums_Info.OriginType Origen
        {
            get { return _Origen; }
            set { _Origen = value; }
        }

        public string RFC
        {
            get { return _RFC; }
            set { _RFC = value; }
        }

        public CLS_Enums_Info.ArticleType Articulo
        {
            get { return _Articulo; }
            set { _Articulo = value; }
        }

        #endregion Properties

        #region Methods

        /// <summary>
        /// Builds the client identity from the process settings, hooks the connection and request
        /// handlers, and connects to SERVER0IP:SERVER0PORT.
        /// </summary>
        public virtual void ConnectToServer0()
        {
            try
            {
                // The client is only created when SERVER0 is on. So whenever S0Client is non-null,
                // LorvavexProcess is non-null too, which the disconnect checks in StopByError and
                // Finish rely on.
                if (LorvavexProcess != null && LorvavexProcess.SERVER0)
                {
                    CLS_ServerZeroClient.Client_Info oSClient = new CLS_ServerZeroClient.Client_Info();

                    oSClient.Id = LorvavexProcess.PROCESSID;
                    oSClient.Module = LorvavexProcess.MODULE;
                    oSClient.Name = LorvavexProcess.NAME;
                    oSClient.Description = LorvavexProcess.DESCRIPTION;

                    S0Client = new CLS_ServerZeroClient(oSClient);

                    // Handlers are attached before Connect so that any status or request raised
                    // once the connection is up reaches this class.
                    S0Client.OnServerZeroConnection += OnS0Connection;
                    S0Client.OnResquest += OnS0Request;

                    S0Client.Connect(LorvavexProcess.SERVER0IP, LorvavexProcess.SERVER0PORT, 1000);
                }
            }
            catch (Exception ex)
            {
                // A failed connect is recorded like any other error and ends the process through
                // StopByError.
                AddError(string.Format("ConnectToServer0(): {0}", ex.Message));
                StopByError();
            }
        }

        /// <summary>
        /// Fills default settings only when none exist yet, so settings already present are kept.
        /// Example: GetProcess("") gives PROCESSID "ANTI.ARTI.1.0.0.0" and SERVER0 false, so the
        /// parameterless constructor never connects, while GetProcess("P1") gives PROCESSID "P1"
        /// and SERVER0 true.
        /// </summary>
        public virtual void GetProcess(string IDProcess)
        {
            try
            {
                if (LorvavexProcess == null)
                {
                    new CLS_LorvavexProcess_BAL();
                    LorvavexProcess = new CLS_LorvavexProcess_Info()
                    {
                        Id = 1,
                        PROCESSID = string.IsNullOrEmpty(IDProcess) ? "ANTI.ARTI.1.0.0.0" : IDProcess,
                        MODULE = "LORVAVEX.ANTIARTI.ANTIARTI.1.0.0.0",
                        NAME = "BlackListsNET.v1.0.0.12",
                        DESCRIPTION = "Digitalizador_SAT1_0_0_13",
                        ISAUTO = true,
                        SERVER0 = string.IsNullOrEmpty(IDProcess) ? false : true,
                        FORM = false,
                        SERVER0IP = "127.0.0.1",
                        SERVER0PORT = 3578
                    };
                }
            }
            catch (Exception ex)
            {
                AddError(string.Format("GetProcess(): {0}", ex.Message));
                StopByError();
            }
        }

        /// <summary>
        /// Copies each field into this instance's own settings object, creating it first if needed.
        /// A null argument leaves the new object's default values. Example: IDProcess "P7" sets
        /// PROCESSID to "P7" and SERVER0 to true whatever the source says, and an empty IDProcess
        /// keeps both from the source.
        /// </summary>
        public virtual void SetProcess(CLS_LorvavexProcess_Info _LorvavexProcess, string IDProcess)
        {
            if (LorvavexProcess == null)
                LorvavexProcess = new CLS_LorvavexProcess_Info();

            if (_LorvavexProcess != null)
            {
                LorvavexProcess.Id = _LorvavexProcess.Id;
                LorvavexProcess.PROCESSID = string.IsNullOrEmpty(IDProcess) ? _LorvavexProcess.PROCESSID : IDProcess;
                LorvavexProcess.MODULE = _LorvavexProcess.MODULE;
                LorvavexProcess.NAME = _LorvavexProcess.NAME;
                LorvavexProcess.DESCRIPTION = _LorvavexProcess.DESCRIPTION;
                LorvavexProcess.ISAUTO = _LorvavexProcess.ISAUTO;
                LorvavexProcess.SERVER0 = string.IsNullOrEmpty(IDProcess) ? _LorvavexProcess.SERVER0 : true;
                LorvavexProcess.FORM = _LorvavexProcess.FORM;
                LorvavexProcess.SERVER0IP = _LorvavexProcess.SERVER0IP;
                LorvavexProcess.SERVER0PORT = _LorvavexProcess.SERVER0PORT;
            }
        }

        /// <summary>
        /// Same field copy as the overload above, with no PROCESSID or SERVER0 override.
        /// </summary>
        public virtual void SetProcess(CLS_LorvavexProcess_Info _LorvavexProcess)
        {
            if (LorvavexProcess == null)
                LorvavexProcess = new CLS_LorvavexProcess_Info();

            if (_LorvavexProcess != null)
            {
                LorvavexProcess.Id = _LorvavexProcess.Id;
                LorvavexProcess.PROCESSID = _LorvavexProcess.PROCESSID;
                LorvavexProcess.MODULE = _LorvavexProcess.MODULE;
                LorvavexProcess.NAME = _LorvavexProcess.NAME;
                LorvavexProcess.DESCRIPTION = _LorvavexProcess.DESCRIPTION;
                LorvavexProcess.ISAUTO = _LorvavexProcess.ISAUTO;
                LorvavexProcess.SERVER0 = _LorvavexProcess.SERVER0;
                LorvavexProcess.FORM = _LorvavexProcess.FORM;
                LorvavexProcess.SERVER0IP = _LorvavexProcess.SERVER0IP;
                LorvavexProcess.SERVER0PORT = _LorvavexProcess.SERVER0PORT;
            }
        }

        /// <summary>
        /// Routes every background response into BackgroundCallBack, which decides whether
        /// OnCallback subscribers see it.
        /// </summary>
        public virtual void SetThread()
        {
            callback = new CLS_BackgroundCallBack();
            callback.GralCallBack += new EventHandler<CLS_BackgroundResponse>(BackgroundCallBack);
        }

        /// <summary>
        /// These setters do nothing while LorvavexProcess is null.
        /// </summary>
        public virtual void SetIsAuto(bool _IsAuto)
        {
            if (LorvavexProcess != null)
                LorvavexProcess.ISAUTO = _IsAuto;
        }

        public virtual void SetWithServer0(bool _Withserver0)
        {
            if (LorvavexProcess != null)
                LorvavexProcess.SERVER0 = _Withserver0;
        }

        public virtual void SetWithForm(bool _WithForm)
        {
            if (LorvavexProcess != null)
                LorvavexProcess.FORM = _WithForm;
        }

        /// <summary>
        /// Creates the list on first use and sets HasError, so a later check of HasError shows that
        /// at least one message exists.
        /// </summary>
        public virtual void AddError(string _error)
        {
            if (ErrorList == null)
                ErrorList = new List<string>();

            ErrorList.Add(_error);
            HasError = true;
        }

        /// <summary>
        /// Disconnects from the server when connected, then fires NormalExit followed by
        /// ExitMessage. The message joins errors with no separator, so ["a", "b"] becomes "ab".
        /// </summary>
        public virtual void StopByError()
        {
            if (ErrorList == null)
                ErrorList = new List<string>();

            if (S0Client != null && LorvavexProcess.SERVER0)
                S0Client.Disconnect();

            callback.FireEvent(new CLS_BackgroundResponseInfo()
            {
                StepCustom = "NormalExit"
            });

            callback.FireEvent(new CLS_BackgroundResponseInfo()
            {
                StepCustom = "ExitMessage",
                MssgGral = string.Join("", ErrorList)
            });
        }

        /// <summary>
        /// Normal-completion counterpart of StopByError: same disconnect and two events, but
        /// ExitMessage carries _mssg instead of the errors.
        /// </summary>
        public virtual void Finish(string _mssg)
        {
            if (S0Client != null && LorvavexProcess.SERVER0)
                S0Client.Disconnect();

            callback.FireEvent(new CLS_BackgroundResponseInfo()
            {
                StepCustom = "NormalExit"
            });

            callback.FireEvent(new CLS_BackgroundResponseInfo()
            {
                StepCustom = "ExitMessage",
                MssgGral = _mssg
            });
        }

        /// <summary>
        /// With FORM set, DigitalizacionLN is handed to callback.RunMethod wrapped in a Thread, and
        /// results arrive through events. Otherwise it runs inline and the outcome goes into
        /// strResult as "1$%&amp;flag$%&amp;text". Example: a success gives "1$%&amp;1$%&amp;OK",
        /// and errors "x" and "y" give "1$%&amp;0$%&amp;xy". Nothing runs when LorvavexProcess is
        /// null.
        /// </summary>
        public virtual void Start()
        {
            if (LorvavexProcess != null)
            {
                if (LorvavexProcess.FORM)
                {
                    callback.RunMethod(new Thread(delegate () { DigitalizacionLN(); }));
                }
                else
                {
                    DigitalizacionLN();
                    strResult = string.Format("{0}$%&{1}$%&{2}", 1,
                       HasError ? "0" : "1", HasError ? string.Join("", ErrorList) : "OK");
                }
            }
        }

        /// <summary>
        /// Same dispatch as Start but for DeleteDocument, and no strResult is written, so callers
        /// see the outcome only through events, HasError or ErrorList.
        /// </summary>
        public virtual void StartDelete(GridCheckBoxRowSelector TempGridCheckMark)
        {
            if (LorvavexProcess != null)
            {
                if (LorvavexProcess.FORM)
                {
                    callback.RunMethod(new Thread(delegate () { DeleteDocument(TempGridCheckMark); }));
                }
                else
                {
                    DeleteDocument(TempGridCheckMark);
                }
            }
        }
        #endregion Methods

        #region Digitalizacion

        /// <summary>
        /// Runs three numbered steps: resolve ids (1.0), query documents (2.0), then publish them
        /// (3.0). Success fires ldData and NormalExit. Any failure falls to the finally block,
        /// which ends through StopByError.
        /// </summary>
        public virtual void DigitalizacionLN()
        {
            bool _result;

            try
            {
                NumeroPaso = "1.0";
                DescripcionPaso = "Obteniendo ClientOrSupplier.";
                _result = true;
                // State is reset per run, so errors from an earlier run on the same instance do
                // not leak into this one.
                HasError = false;
                ErrorList = new List<string>();

                //1.- Obtener información de catalago en Lorvavex -> ClientOrSupplier, CLS_BookBAL
                List<object> objListClientOrSuplier = new List<object>();
                objListClientOrSuplier = GetClientOrSupplierData(ref _result);
                // The ldList event is fired before _result is checked, so on a failed lookup the
                // subscribers get a null ObjList before the error exit.
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ldList",
                    ObjList = objListClientOrSuplier
                });

                // The helper has already recorded its error, so this bare throw only jumps to the
                // catch, where HasError stops a second, empty message being added.
                if (!_result) throw new Exception();

                //2.- Cargar la información en el Grid
                NumeroPaso = "2.0";
                DescripcionPaso = "Obteniendo lista de documentos.";
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FormMssgEvent",
                    MssgDet = "Espere un momento...",
                    MssgGral = "Consultando documentos..."
                });

                // Uses IdBook and IdClientSupplier set by step 1.
                var listaDocumentos = GetListaDocumentos(ref _result);

                if (!_result) throw new Exception();
                
                NumeroPaso = "3.0";
                DescripcionPaso = "Final.";
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FormMssgEvent",
                    MssgDet = "Finalizado",
                    MssgGral = "Consultando documentos..."
                });

                // The table is sent only after the Finalizado message, so the form gets the data
                // as the last event before NormalExit.
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ldData",
                    TableValue = listaDocumentos
                });                

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "NormalExit"
                });
            }
            catch (Exception ex)
            {
                // This also covers exceptions thrown without AddError. HasError and ErrorList are
                // cleared at the start of each run.
                if (!HasError)
                    AddError(string.Format("DigitalizacionLN() : {0}", ex.Message));
                // Guarantees the finally block takes the StopByError path.
                HasError = true;
            }
            finally
            {
                if (HasError)
                {                    
                    StopByError();
                }
            }
        }

        /// <summary>
        /// Sets IdBook and IdClientSupplier from the RFC.
        /// </summary>
        public virtual List<object> GetClientOrSupplierData(ref bool _result)
        {
            // Proveedores searches suppliers by RFC, and any other Origen searches clients. In
            // each case the book id comes from the book named by that business object. When no
            // record matches, both ids keep their earlier values, which are 0 on a new instance,
            // and _result is still true.
            try
            {
                if(Origen == CLS_Enums_Info.OriginType.Proveedores)
                {
                    CLS_SupplierBAL ObjBalSupplier = new CLS_SupplierBAL();
                    CLS_SupplierInfo ObjInfoSupplier = ObjBalSupplier.GetEntityObjectByRfc(RFC);
                    if (ObjInfoSupplier != null)
                    {
                        CLS_BookInfo ObjInfoBook = new CLS_Book().GetBook(ObjBalSupplier.Book_Name);
                        IdBook = ObjInfoBook.Id;
                        IdClientSupplier = ObjInfoSupplier.Id;
                    }                    
                }
                else
                {
                    Client ObjBalClient = new Client();
                    CLS_ClientInfo ObjInfoClient = ObjBalClient.GetClient(RFC);
                    if (ObjInfoClient != null)
                    {
                        CLS_BookInfo ObjInfoBook = new CLS_Book().GetBook(ObjBalClient.Book_Name);
                        IdBook = ObjInfoBook.Id;
                        IdClientSupplier = ObjInfoClient.Id;
                    }
                }

                // The returned list is always [IdBook, IdClientSupplier] in that order, and it is
                // passed unchanged as the ldList payload.
                List<object> objList = new List<object>();
                objList.Add(IdBook);
                objList.Add(IdClientSupplier);

                _result = true;
                return objList;
            }
            catch (Exception ex)
            {
                _result = false;
                AddError(string.Format("GetClientOrSupplierData() : {0}", ex.Message));
                return null;
            }
        }

        /// <summary>
        /// Queries documents for RFC, IdBook, IdClientSupplier and Articulo. On failure it returns
        /// null with _result false and one message recorded.
        /// </summary>
        public virtual DataTable GetListaDocumentos(ref bool _result)
        {
            try
            {
                var ObjBalDigitalizador = new CLS_Digitalizador_BAL();
                DataTable dt_Liberadas = ObjBalDigitalizador.GetDocumentosDigitalizados(RFC, IdBook, IdClientSupplier, Articulo);
                _result = true;
                return dt_Liberadas;
            }
            catch (Exception ex)
            {
                _result = false;
                AddError(string.Format("GetListaDocumentos() : {0}", ex.Message));
                return null;
            }
        }

        /// <summary>
        /// Deletes the selected documents, then reloads and publishes the refreshed list. Success
        /// ends through Finish with a fixed confirmation message, and failure ends through
        /// StopByError. Unlike DigitalizacionLN, it fires no NormalExit inside the try block,
        /// because Finish fires it.
        /// </summary>
        public virtual void DeleteDocument(GridCheckBoxRowSelector TempGridCheckMark)
        {
            bool _result;

            try
            {
                NumeroPaso = "1.0";
                DescripcionPaso = "Eliminar";
                _result = true;
                HasError = false;
                ErrorList = new List<string>();
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FormMssgEvent",
                    MssgDet = "Borrando documento(s)...",
                    MssgGral = "Consultando documentos..."
                });

                // A failed deletion skips the reload, so the form keeps its previous table.
                DeleteList(TempGridCheckMark, ref _result);                
                if (!_result) throw new Exception();

                //2.- Cargar la información en el Grid
                NumeroPaso = "2.0";
                DescripcionPaso = "Obteniendo lista de documentos.";
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FormMssgEvent",
                    MssgDet = "Espere un momento...",
                    MssgGral = "Consultando documentos..."
                });

                var listaDocumentos = GetListaDocumentos(ref _result);
                
                if (!_result) throw new Exception();

                NumeroPaso = "3.0";
                DescripcionPaso = "Final.";
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FormMssgEvent",
                    MssgDet = "Finalizado",
                    MssgGral = "Consultando documentos..."
                });

                // On success this ldData event comes before the NormalExit and ExitMessage that
                // Finish fires in the finally block.
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ldData",
                    TableValue = listaDocumentos
                });
                
            }
            catch (Exception ex)
            {
                if (!HasError)
                    AddError(string.Format("DeleteDocument() : {0}", ex.Message));
                HasError = true;
            }
            finally
            {
                if (HasError)
                {
                    StopByError();
                }
                else
                {
                    Finish("Documento(s) eliminado(s).");
                }
            }
        }

        /// <summary>
        /// Deletes the selected rows' documents.
        /// </summary>
        public virtual void DeleteList(GridCheckBoxRowSelector TempGridCheckMark, ref bool _result)
        {
            // Each selected row must be a DataRowView with an IdArticulo column holding an
            // integer. Otherwise the conversion throws and the loop stops. Rows deleted before the
            // failing one stay deleted, since each Delete call is separate.
            try
            {
                var ObjBalArticulo = new CLS_Digitalizador_BAL();

                int i = 0;
                int IdArticulo;
                while (i < TempGridCheckMark.SelectedCount)
                {
                    // Goes through ToString and Convert.ToInt32, so a stored value of 42 becomes
                    // "42" and then 42. A non-numeric value throws FormatException, which the
                    // catch records.
                    IdArticulo = Convert.ToInt32((TempGridCheckMark.GetSelectedRow(i) as DataRowView).Row["IdArticulo"].ToString());
                    ObjBalArticulo.Delete(IdArticulo);
                    i++;
                }

                _result = true;
            }
            catch (Exception ex)
            {
                _result = false;
                AddError(string.Format("DeleteList() : {0} ", ex.Message));
            }
        }

        #endregion Digitalizacion

        #region Server0

        /// <summary>
        /// Responses marked "Commit" are dropped. All others reach OnCallback subscribers only when
        /// FORM is set, so console runs send nothing to them.
        /// </summary>
        private void BackgroundCallBack(object sender, CLS_BackgroundResponse e)
        {
            
            switch (e.Response.StepCustom)
            {
                case "Commit":
                    break;

                default:
                    {
                        if (LorvavexProcess != null && LorvavexProcess.FORM)
                        {
                            cb(this, e.Response);
                        }
                    }
                    break;
            }
        }

        /// <summary>
        /// A refused connection is treated as a fatal error and ends the process the same way a
        /// step failure does.
        /// </summary>
        private void OnS0Connection(CLS_ServerZeroClient.ConnectionStatus status)
        {
            if (!status.IsConnected)
            {
                AddError("Conexión rechazada");
                StopByError();
            }
        }

        /// <summary>
        /// Every request gets a reply tagged with its Id and a UTC timestamp. ESTATUS returns the
        /// current step, for example Description "2.0 - Obteniendo lista de documentos." with Data
        /// "2.0". PAUSE, RESUME and DETENER_PROCESO are only acknowledged: this handler changes no
        /// state for them. Any other request type is answered with the response's default values.
        /// </summary>
        private void OnS0Request(CLS_ServerZeroClient client, CLS_ServerZeroClient.Request request)
        {
            var Response = new CLS_ServerZeroClient.Response(request.Id);

            switch (request.ResquestType)
            {
                case CLS_ServerZeroClient.eRequestType.ESTATUS:
                    {
                        Response.OK = true;
                        Response.Description = NumeroPaso + " - " + DescripcionPaso;
                        Response.Data = NumeroPaso;
                    }
                    break;

                case CLS_ServerZeroClient.eRequestType.PAUSE:
                    {
                        Response.OK = true;
                        Response.Description = "Pausado";
                    }
                    break;

                case CLS_ServerZeroClient.eRequestType.RESUME:
                    {
                        Response.OK = true;
                        Response.Description = "Resumido";
                    }
                    break;

                case CLS_ServerZeroClient.eRequestType.DETENER_PROCESO:
                    {
                        Response.OK = true;
                        Response.Description = "Detenido";
                    }
                    break;
            }

            // Set after the switch so that every branch, including unmatched request types, is
            // stamped.
            Response.ResponseDate = DateTime.UtcNow;
            S0Client.SendResponse(Response);
        }

        #endregion Server0
    }
}
