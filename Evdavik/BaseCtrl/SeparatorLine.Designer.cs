using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Evdavik.BaseCtrl
{
    public partial class SeparatorLine
    {
        private IContainer components;

        //SeparatorLine overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        //This call is required by the Windows Form Designer.
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.LabelControl = new Label();
            this.Panel1 = new Panel();
            this.SuspendLayout();
            //
            //LabelControl
            //
            this.LabelControl.BackColor = Color.Transparent;
            this.LabelControl.Name = "LabelControl";
            this.LabelControl.Size = new Size(276, 20);
            this.LabelControl.TabIndex = 36;
            this.LabelControl.TextAlign = ContentAlignment.MiddleLeft;
            this.LabelControl.Visible = false;
            //
            //Panel1
            //
            this.Panel1.Anchor = ((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right);
            this.Panel1.BackColor = Color.DarkGray;
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new Size(398, 2);
            this.Panel1.TabIndex = 37;
            //
            //SeparatorLine
            //
            this.Controls.AddRange(new Control[] { this.Panel1, this.LabelControl });
            this.Name = "SeparatorLine";
            this.Size = new Size(400, 2);
            this.ResumeLayout(false);
        }

        public virtual Label LabelControl { get; set; }

        internal virtual Panel Panel1 { get; set; }
    }
}
