using System;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace AuditaNET.Classes
{
    /// <summary>
    /// The designer part of the windows whose designer file the repository lacks (their code declares the controls
    /// and calls InitializeComponent): each declared component is created, and the controls that nothing holds are
    /// put on the window, one below the other, so that the code finds them; their layout is not in the repository.
    /// </summary>
    internal static class FormControls
    {
        internal static void Create(Form form)
        {
            form.SuspendLayout();
            foreach (FieldInfo field in form.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly))
            {
                if (!typeof(Component).IsAssignableFrom(field.FieldType) || field.FieldType.IsAbstract || field.GetValue(form) != null
                    || field.FieldType.GetConstructor(Type.EmptyTypes) == null)
                {
                    continue;
                }
                object component = Activator.CreateInstance(field.FieldType);
                field.SetValue(form, component);
                Control control = component as Control;
                if (control != null && !(control is Form))
                {
                    control.Name = field.Name;
                    control.Dock = DockStyle.Top;
                    form.Controls.Add(control);
                }
            }
            form.ResumeLayout(false);
        }
    }
}

namespace AuditaNET.Forms
{
    public partial class xANC110012_AltoVolumen
    {
        private void InitializeComponent() { AuditaNET.Classes.FormControls.Create(this); }
    }
}

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP201111
    {
        private void InitializeComponent() { AuditaNET.Classes.FormControls.Create(this); }
    }
}

namespace AuditaNET.Forms.ERP
{
    public partial class xERP140010
    {
        private void InitializeComponent() { AuditaNET.Classes.FormControls.Create(this); }
    }

    public partial class xERP140011
    {
        private void InitializeComponent() { AuditaNET.Classes.FormControls.Create(this); }
    }
}

namespace AuditaNET.Forms.Talvatec
{
    public partial class xANC710010
    {
        private void InitializeComponent() { AuditaNET.Classes.FormControls.Create(this); }
    }

    public partial class xANC740010
    {
        private void InitializeComponent() { AuditaNET.Classes.FormControls.Create(this); }
    }
}
