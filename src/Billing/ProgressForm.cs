using System;
using System.Drawing;
using System.Windows.Forms;

namespace Billing
{
    /// <summary>
    /// A small window with a line of text and a progress bar, shown while an import works on the
    /// window's own thread; each call lets the window's pending messages run, so it appears and repaints.
    /// </summary>
    public class ProgressForm : Form
    {
        private readonly Label text_ = new Label { Dock = DockStyle.Top, Height = 28, TextAlign = ContentAlignment.MiddleLeft };
        private readonly ProgressBar bar_ = new ProgressBar { Dock = DockStyle.Top };

        public ProgressForm()
        {
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ControlBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new Size(380, 60);
            Padding = new Padding(8, 4, 8, 4);
            Controls.Add(bar_);
            Controls.Add(text_);
        }

        public void SetTitle(string title) { Text = title; Application.DoEvents(); }
        public void SetText(string text) { text_.Text = text; Application.DoEvents(); }
        public void SetRange(int min, int max) { bar_.Minimum = min; bar_.Maximum = Math.Max(min, max); }
        public void SetProgress(int value) { bar_.Value = Math.Max(bar_.Minimum, Math.Min(bar_.Maximum, value)); Application.DoEvents(); }
        public void Stop() { Close(); }
    }
}
