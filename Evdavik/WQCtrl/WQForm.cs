/*
 * Hosts a scrolling page of WQControl questions with a proceed button. Questions are found by
 * their nr among the direct child controls, and the get_ and set_ methods forward answer, weight
 * and remark to the matching question, returning null or doing nothing when none matches. Each
 * layout pass sizes the scroll area to the summed question heights and moves the button near the
 * bottom right; the button is shown only while NextNode is set, and clicking it selects that node
 * in its tree view.
 */
namespace WQCtrl
{
	using System;
	using System.ComponentModel;
	using System.Diagnostics;
	using System.Drawing;
	using System.Runtime.CompilerServices;
	using System.Windows.Forms;
    using Evdavik.BaseCtrl;
    using Evdavik.GlobalRes;
    using Strings = Microsoft.VisualBasic.Strings;

	public class WQForm : Evdavik.BaseCtrl.BaseControl
	{
		public WQForm()
		{

			// Dieser Aufruf ist für den Designer erforderlich.
			InitializeComponent();

		}
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		protected override void OnLayout(LayoutEventArgs levent)
		{
			base.OnLayout(levent);
			if (!DesignMode)
			{
                DoLayout();
			}
		}

		/// <summary>
		/// The scroll height is the sum of all question heights, while the bottom-most question
		/// supplies the remark height used for the button. AutoScrollPosition is negative when
		/// scrolled, so adding it turns content coordinates into client coordinates. For two
		/// questions 96 high, no remark lines and no scrolling, the button lands at y 157, 110
		/// pixels left of the right edge.
		/// </summary>
		public void DoLayout()
		{
            int maxbottom = Int32.MinValue;
            int panelbottom = 0;
            WQControl lastcontrol = null;

            foreach (Control c in Controls)
                if (c is WQControl) {
                    if (c.Bottom > maxbottom) {
                        lastcontrol = (WQControl)c;
                        maxbottom = c.Bottom;
                    }
                    panelbottom += c.Height;
                }
            if (lastcontrol != null)
            {
                AutoScrollMinSize = new Size(400, panelbottom);
                ProceedButton.Location = new Point(Width - 110 + AutoScrollPosition.X, panelbottom - 35 + lastcontrol.RemarkLines * 20 + AutoScrollPosition.Y);
            }
		}

		public object get_antwort(string nr)
		{
            WQControl ctrl = FindControl(nr);
            if (ctrl == null) return null;
            else
                return ctrl.antwort;
		}
		public void set_antwort(string nr, object value)
		{
            WQControl ctrl = FindControl(nr);
            if (ctrl != null)
            {
                ctrl.antwort = value;
            }
		}

        public object get_gewicht(string nr)
        {
            WQControl ctrl = FindControl(nr);
            if (ctrl == null) return null;
            else
                return ctrl.gewicht;
        }
        public void set_gewicht(string nr, object value)
        {
            WQControl ctrl = FindControl(nr);
            if (ctrl != null)
            {
                ctrl.gewicht = value;
            }
        }

        /// <summary>
        /// A question without a remark box has the remark null.
        /// </summary>
        public string get_remark(string nr)
        {
            WQControl ctrl = FindControl(nr);
            if (ctrl == null) return null;
            else
                return ctrl.Remark;
        }
        public void set_remark(string nr, string value)
        {
            WQControl ctrl = FindControl(nr);
            if (ctrl != null)
            {
                ctrl.Remark = value; 
            }
        }   

        /// <summary>
        /// Linear search over the direct children; the first question whose nr equals the string
        /// exactly is returned, otherwise null.
        /// </summary>
        protected WQControl FindControl(string nr)
        {
            foreach (Object c in Controls)
            {
                if ((c is WQControl || c.GetType().IsSubclassOf(typeof(WQControl))) && ((WQControl)c).nr == nr)
                    return (WQControl)c;
            }
            return null;
        }   
        /// <summary>
        /// zur Navigation
        /// </summary>
		TreeNode proceednode = null;
        public TreeNode NextNode
        {
            get { return proceednode; }
            // Setting null hides the proceed button; any node shows it.
            set { proceednode = value; ProceedButton.Visible = (value != null); }
        }
        public string ProceedText
        {
            get { return ProceedButton.Text; }
            set { ProceedButton.Text = value; }
        }

		private System.ComponentModel.IContainer components;
        ///<summary>Für den Windows Form-Designer ist die folgende Prozedur erforderlich
        ///Sie kann mit dem Windows Form-Designer modifiziert werden.  
        ///Verwenden Sie nicht den Code-Editor zu Änderung.</summary>
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.ProceedButton = new System.Windows.Forms.Button();
			this.SuspendLayout();
			//
			//ProceedButton
			//
			this.ProceedButton.BackColor = System.Drawing.Color.LightSteelBlue;
			this.ProceedButton.ForeColor = System.Drawing.Color.FromArgb(0, 51, 0);
			this.ProceedButton.Location = new System.Drawing.Point(300, 60);
			this.ProceedButton.Name = "ProceedButton";
			this.ProceedButton.Size = new System.Drawing.Size(80, 23);
			this.ProceedButton.TabIndex = 18;
			this.ProceedButton.Text = "Weiter";
			//
			//WQForm
			//
			this.AutoScroll = true;
			this.AutoScrollMinSize = new System.Drawing.Size(400, 100);
			this.Controls.AddRange(new System.Windows.Forms.Control[] { this.ProceedButton });
			this.Name = "WQForm";
			this.Size = new System.Drawing.Size(400, 100);
			this.ResumeLayout(false);
		}

		[AccessedThroughProperty("ProceedButton")]
		private Button _ProceedButton;

		public virtual Button ProceedButton
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _ProceedButton; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Moving the Click handler from the old button to the new one keeps exactly one
				// handler attached; InitializeComponent assigns through this setter, so the
				// designer's button is wired too.
				if (_ProceedButton != null)
					_ProceedButton.Click -= ProceedButton_Click;
				_ProceedButton = value;
				if (_ProceedButton != null)
					_ProceedButton.Click += ProceedButton_Click;
			}
		}

		private void ProceedButton_Click(object sender, EventArgs e)
		{
			// Navigation happens by changing the tree view's selection to the stored node.
			if (proceednode != null)
				proceednode.TreeView.SelectedNode = proceednode;
		}
	}
}
