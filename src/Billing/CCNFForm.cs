using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms; 

namespace Billing
{
    /// <summary>
    /// Form with no controls. InitializeComponent only sets its size, scaling and title.
    /// </summary>
    public class CCNFForm : Form
    {
        private System.ComponentModel.IContainer components = null;

        public CCNFForm()
        {
            InitializeComponent();
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // components is never assigned here, so the null check keeps Dispose from throwing.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            // Always call base so the Form's own resources are released.
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // CCNFForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(599, 272);
            this.Name = "CCNFForm";
            this.Text = "CCNFForm";
            this.ResumeLayout(false);

        } 
        #endregion
    }
}
