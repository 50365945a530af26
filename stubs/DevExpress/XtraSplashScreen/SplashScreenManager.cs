// Stand-in for DevExpress DevExpress.XtraSplashScreen.SplashScreenManager, written from this project's callers.
using System;
using System.ComponentModel;
using System.Windows.Forms;
using DevExpress.XtraWaitForm;

namespace DevExpress.XtraSplashScreen
{
    /// <summary>Shows and closes a wait form (a form of the type given) over a parent form. The form runs on the
    /// calling (UI) thread and is repainted whenever its caption or description changes.</summary>
    public class SplashScreenManager : Component
    {
        readonly Form parent;
        readonly Type formType;
        Form form;

        public SplashScreenManager() { }

        public SplashScreenManager(Form parentForm, Type splashFormType, bool useFadeIn, bool useFadeOut)
        {
            parent = parentForm;
            formType = splashFormType;
        }

        public SplashScreenManager(Form parentForm, Type splashFormType, bool useFadeIn, bool useFadeOut, bool throwExceptionIfAlreadyOpened)
            : this(parentForm, splashFormType, useFadeIn, useFadeOut) { }

        public SplashScreenManager(Type splashFormType, SplashFormProperties properties)
            : this(properties != null ? properties.ParentForm : null, splashFormType, properties != null && properties.UseFadeInEffect, properties != null && properties.UseFadeOutEffect) { }

        /// <summary>The manager whose form is shown (the last one shown), or null.</summary>
        public static SplashScreenManager Default { get; private set; }

        public int ClosingDelay { get; set; }

        public bool IsSplashFormVisible { get { return form != null && !form.IsDisposed && form.Visible; } }

        public void ShowWaitForm()
        {
            if (IsSplashFormVisible || formType == null) return;
            form = (Form)Activator.CreateInstance(formType);
            form.ShowInTaskbar = false;
            if (parent != null && !parent.IsDisposed && parent.Visible)
            {
                form.StartPosition = FormStartPosition.Manual;
                form.Location = new System.Drawing.Point(parent.Left + (parent.Width - form.Width) / 2, parent.Top + (parent.Height - form.Height) / 2);
                form.Show(parent);
            }
            else
            {
                form.StartPosition = FormStartPosition.CenterScreen;
                form.Show();
            }
            Default = this;
            Paint();
        }

        public void CloseWaitForm()
        {
            if (form != null && !form.IsDisposed) form.Close();
            form = null;
            if (Default == this) Default = null;
        }

        public void SetWaitFormCaption(string caption)
        {
            var w = form as WaitForm;
            if (w != null) { w.SetCaption(caption); Paint(); }
        }

        public void SetWaitFormDescription(string description)
        {
            var w = form as WaitForm;
            if (w != null) { w.SetDescription(description); Paint(); }
        }

        void Paint()
        {
            if (form != null && !form.IsDisposed) form.Refresh();
        }

        public static void ShowForm(Form parentForm, Type formType, bool useFadeIn, bool useFadeOut, bool throwExceptionIfAlreadyOpened)
        {
            if (Default != null && Default.IsSplashFormVisible) return;
            new SplashScreenManager(parentForm, formType, useFadeIn, useFadeOut).ShowWaitForm();
        }

        public static void ShowForm(Form parentForm, Type formType, bool useFadeIn, bool useFadeOut)
        {
            ShowForm(parentForm, formType, useFadeIn, useFadeOut, false);
        }

        public static void ShowForm(Type formType) { ShowForm(null, formType, true, true, false); }

        public static void CloseForm()
        {
            if (Default != null) Default.CloseWaitForm();
        }

        public static void CloseForm(bool throwExceptionIfAlreadyClosed) { CloseForm(); }

        protected override void Dispose(bool disposing)
        {
            if (disposing) CloseWaitForm();
            base.Dispose(disposing);
        }
    }
}
