/*
 * Runs caller-supplied work on a background Thread and sends progress or results back through the
 * GralCallBack event. A caller assigns ThreadToRun, or passes it to a RunMethod overload, which
 * marks it as a background thread and starts it. The worker builds a CLS_BackgroundResponseInfo
 * and calls FireEvent, which wraps it in a CLS_BackgroundResponse and posts it to the
 * SynchronizationContext captured when this object was constructed. CancelTask only sets
 * CancellationPending, so the worker must poll that flag itself to stop.
 */
using System;
using System.Threading;
using System.ComponentModel;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2
{
    public class CLS_BackgroundCallBack
    {
        #region Events
        public event EventHandler<CLS_BackgroundResponse> GralCallBack;
        #endregion

        #region Variables
        private Boolean m_CancellationPending;
        #endregion

        #region Properties
        public Object obj { get; set; }
        public Thread ThreadToRun { get; set; }
        public bool CancellationPending
        {
            get { return m_CancellationPending; }
        }

        #endregion

        #region Constructors
        public CLS_BackgroundCallBack()
        {
            // The context is captured here, at construction, so build this object on the thread
            // that should receive GralCallBack, such as a UI thread; if that thread has no
            // context, AsyncOperationManager supplies a plain one whose Post queues to the thread
            // pool.
            SyncContext = AsyncOperationManager.SynchronizationContext;
        }

        public CLS_BackgroundCallBack(object _obj)
        {
            obj = _obj;
            SyncContext = AsyncOperationManager.SynchronizationContext;
        }
        #endregion

        #region Private Methods
        private void TriggerGralCallBack(CLS_BackgroundResponse response)
        {
            if (GralCallBack != null)
            {
                // The sender is obj when one was given, otherwise this callback object, so
                // handlers can recover the caller's state from the sender.
                GralCallBack(obj == null ? this : obj, response);
            }
        }
        #endregion

        #region Public Methods

        public void RunMethod()
        {
            this.m_CancellationPending = false;

            // A null ThreadToRun makes the call return silently without starting anything.
            if (ThreadToRun != null)
            {
                ThreadToRun.IsBackground = true;
                // A Thread can be started only once, so each further run needs a new Thread
                // assigned first, or Start throws.
                ThreadToRun.Start();
            }
        }

        public void RunMethod(Thread _ThreadToRun)
        {
            this.ThreadToRun = _ThreadToRun;
            this.RunMethod();
        }

        public void RunMethod(CLS_Enums_Info.ApartmentState ApartmentStateType)
        {
            this.m_CancellationPending = false;

            if (ThreadToRun != null)
            {
                // Ninguno leaves the thread's default apartment state; SetApartmentState must run
                // before Start, which is why it comes first.
                if (ApartmentStateType != CLS_Enums_Info.ApartmentState.Ninguno)
                {
                    if (ApartmentStateType == CLS_Enums_Info.ApartmentState.MTA)
                    {
                        ThreadToRun.SetApartmentState(ApartmentState.MTA);
                    }
                    if (ApartmentStateType == CLS_Enums_Info.ApartmentState.STA)
                    {
                        ThreadToRun.SetApartmentState(ApartmentState.STA);
                    }
                    if (ApartmentStateType == CLS_Enums_Info.ApartmentState.Unknown)
                    {
                        ThreadToRun.SetApartmentState(ApartmentState.Unknown);
                    }
                }

                ThreadToRun.IsBackground = true;
                ThreadToRun.Start();
            }
        }

        public void RunMethod(Thread _ThreadToRun, CLS_Enums_Info.ApartmentState ApartmentStateType)
        {
            this.ThreadToRun = _ThreadToRun;
            this.RunMethod(ApartmentStateType);
        }

        public void FireEvent(CLS_BackgroundResponseInfo ResponseInfo)
        {
            // Post is asynchronous, so FireEvent returns before handlers run, and ResponseInfo
            // should not be changed afterwards by the worker.
            SyncContext.Post(delegate(object obj)
            {
                TriggerGralCallBack(new CLS_BackgroundResponse(ResponseInfo));
            }, null);
        }

        public void CancelTask()
        {
            // Setting this flag stops nothing by itself; the running method has to read
            // CancellationPending and return.
            m_CancellationPending = true;
        }

        public void Abort()
        {
            ThreadToRun.Abort();
        }
        #endregion

        #region Readonlys
        public readonly SynchronizationContext SyncContext;
        #endregion
    }
}
