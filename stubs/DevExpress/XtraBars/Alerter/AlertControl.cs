// Stand-in for DevExpress DevExpress.XtraBars.Alerter.AlertControl, written from this project's callers.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraBars.Alerter
{
    /// <summary>Shows alerts as small windows at the bottom right of the screen; clicking one raises AlertClick,
    /// and each closes by itself after AutoFormDelay milliseconds.</summary>
    public class AlertControl : Component
    {
        public AlertControl() { }
        public AlertControl(IContainer container) { if (container != null) container.Add(this); }

        public AlertButtonCollection Buttons { get; } = new AlertButtonCollection();
        public bool ShowPinButton { get; set; } = true;
        public int AutoFormDelay { get; set; } = 7000;

        public event AlertClickEventHandler AlertClick;

        public void Show(Form owner, string caption, string text) { Show(owner, new AlertInfo(caption, text)); }

        public void Show(Form owner, AlertInfo info)
        {
            var form = new Form
            {
                FormBorderStyle = FormBorderStyle.FixedToolWindow, ShowInTaskbar = false, TopMost = true,
                StartPosition = FormStartPosition.Manual, Size = new Size(320, 110), Text = info.Caption
            };
            var label = new Label { Dock = DockStyle.Fill, Text = info.Text, Padding = new Padding(6), Cursor = Cursors.Hand };
            label.Click += (s, e) => { AlertClick?.Invoke(this, new AlertClickEventArgs(info)); form.Close(); };
            form.Controls.Add(label);
            var area = Screen.PrimaryScreen.WorkingArea;
            form.Location = new Point(area.Right - form.Width - 8, area.Bottom - form.Height - 8);
            var timer = new Timer { Interval = Math.Max(1000, AutoFormDelay) };
            timer.Tick += (s, e) => { timer.Dispose(); if (!form.IsDisposed) form.Close(); };
            form.FormClosed += (s, e) => timer.Dispose();
            if (owner != null) form.Show(owner); else form.Show();
            timer.Start();
        }
    }
}
