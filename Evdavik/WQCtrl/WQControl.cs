/*
 * Builds one questionnaire question as a user control: a group box with a number label, a title,
 * an optional comment, a hidden weight drop-down and, after set-up, one input per answer choice
 * plus an optional remark box. Callers register entries with AddChoice and AddWeight, set
 * RemarkLines, then call InitChoices, which creates inputs through the overridable CreateChoice
 * and pairs radio buttons with their values in buttons; InitWeights fills the drop-down. Each
 * layout pass runs DoLayout, which stacks title, comment, inputs and remark top-down and grows the
 * control to fit. antwort and gewicht translate between the selected control and the stored value.
 */
namespace WQCtrl
{
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Diagnostics;
	using System.Drawing;
	using System.Runtime.CompilerServices;
	using System.Windows.Forms;
    using Evdavik.BaseCtrl;

    using Strings = Microsoft.VisualBasic.Strings;
    using Conversion = Microsoft.VisualBasic.Conversion;
    using Operators = Microsoft.VisualBasic.CompilerServices.Operators;
    using Evdavik.GlobalRes;

	// Base class for the questions 
	public class WQControl : BaseControl
	{

		private System.ComponentModel.IContainer components;
		public WQControl()
		{
			// Dieser Aufruf ist für den Designer erforderlich.
			InitializeComponent();
			// Both lists must exist before any layout pass, because OnLayout reads
			// m_choices.Count.
			m_choices = new List<choice>();
			m_weights = new List<choice>();
			buttons = new RadioCollection<object>();

			Frage.Text = Localized.Strings["Frage"];
			comment.BackColor = BaseColors.ContrastBackground;
			comment.ForeColor = BaseColors.LighterForeground;
			Titel.BackColor = BaseColors.Background;
			Titel.ForeColor = BaseColors.Foreground;
		}

		/// <summary>
		/// Docking at the top lets a parent stack questions vertically; id becomes the key returned
		/// by nr, which WQForm uses to find this question.
		/// </summary>
		public WQControl(string id, string nrtext, string titel, string comment = null) : this()
		{
			Left = 2;
			identifier = id;
			Frage.Text = nrtext;
			Titel.Text = titel;
			this.comment.Text = comment;
			Dock = DockStyle.Top;
			buttons = new RadioCollection<object>();
		}

		//UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		//Für den Windows Form-Designer ist die folgende Prozedur erforderlich
		//Sie kann mit dem Windows Form-Designer modifiziert werden.  
		//Verwenden Sie nicht den Code-Editor zu Änderung.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.GroupBox1 = new System.Windows.Forms.GroupBox();
			this.gewichtbox = new System.Windows.Forms.ComboBox();
			this.Frage = new System.Windows.Forms.Label();
			this.comment = new System.Windows.Forms.Label();
			this.Titel = new System.Windows.Forms.Label();
			this.GroupBox1.SuspendLayout();
			this.SuspendLayout();
			//
			//GroupBox1
			//
			this.GroupBox1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.GroupBox1.BackColor = System.Drawing.Color.Transparent;
			this.GroupBox1.Controls.AddRange(new System.Windows.Forms.Control[] { this.gewichtbox, this.Frage, this.comment, this.Titel });
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.Size = new System.Drawing.Size(392, 88);
			this.GroupBox1.TabIndex = 0;
			this.GroupBox1.TabStop = false;
			//
			//gewichtbox
			//
			this.gewichtbox.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.gewichtbox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.gewichtbox.Location = new System.Drawing.Point(292, 12);
			this.gewichtbox.Name = "gewichtbox";
			this.gewichtbox.Size = new System.Drawing.Size(92, 21);
			this.gewichtbox.TabIndex = 0;
			this.gewichtbox.Visible = false;
			//
			//Frage
			//
			this.Frage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.Frage.Font = new System.Drawing.Font("Microsoft Sans Serif", 11f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (byte)0);
			this.Frage.Location = new System.Drawing.Point(8, 8);
			this.Frage.Name = "Frage";
			this.Frage.TabIndex = 2;
			this.Frage.Text = "Label3";
			//
			//comment
			//
			this.comment.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.comment.BackColor = System.Drawing.Color.LightSteelBlue;
			this.comment.Font = new System.Drawing.Font("Microsoft Sans Serif", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
			this.comment.ForeColor = System.Drawing.Color.FromArgb(0, 51, 0);
			this.comment.Location = new System.Drawing.Point(8, 40);
			this.comment.Name = "comment";
			this.comment.Size = new System.Drawing.Size(376, 32);
			this.comment.TabIndex = 1;
			this.comment.Text = "Label2";
			this.comment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.comment.UseMnemonic = false;
			//
			//Titel
			//
			this.Titel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.Titel.BackColor = System.Drawing.Color.SteelBlue;
			this.Titel.Font = new System.Drawing.Font("Microsoft Sans Serif", 11f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (byte)0);
			this.Titel.ForeColor = System.Drawing.Color.WhiteSmoke;
			this.Titel.Location = new System.Drawing.Point(112, 10);
			this.Titel.Name = "Titel";
			this.Titel.Size = new System.Drawing.Size(175, 23);
			this.Titel.TabIndex = 0;
			this.Titel.Text = "Label1";
			this.Titel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.Titel.UseMnemonic = false;
			//
			//WQControl
			//
			this.BackColor = System.Drawing.SystemColors.Window;
			this.Controls.AddRange(new System.Windows.Forms.Control[] { this.GroupBox1 });
			this.Name = "WQControl";
			this.Size = new System.Drawing.Size(396, 96);
			this.GroupBox1.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		[AccessedThroughProperty("GroupBox1")]
		private GroupBox _GroupBox1;
		[AccessedThroughProperty("comment")]
		private Label _comment;
		[AccessedThroughProperty("gewichtbox")]
		private ComboBox _gewichtbox;
		[AccessedThroughProperty("Frage")]
		private Label _Frage;
		[AccessedThroughProperty("Titel")]
		private Label _Titel;

		protected virtual GroupBox GroupBox1
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _GroupBox1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set { _GroupBox1 = value; }
		}

		public virtual Label comment
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _comment; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set { _comment = value; }
		}

		protected virtual ComboBox gewichtbox
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _gewichtbox; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set { _gewichtbox = value; }
		}

		public virtual Label Frage
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _Frage; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set { _Frage = value; }
		}

		public virtual Label Titel
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _Titel; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set { _Titel = value; }
		}

        /// <summary>
        /// One answer or weight entry. A negative index gets no radio button and no drop-down item,
        /// and -1 marks the value antwort or gewicht reports when nothing is selected. For weights,
        /// index must also equal the item's position in the drop-down.
        /// </summary>
        protected class choice
        {
            public int index;
            public object value;
            public string text;
            public Control Label;
            public Control Input;
            public choice(int index, object value, string text)
            {
                this.index = index;
                this.value = value;
                this.text = text;
            }
        }

        private List<choice> m_choices;
        private List<choice> m_weights;

        /// <summary>
        /// Only records the choice; a choice added after InitChoices gets no control and is skipped
        /// by DoLayout.
        /// </summary>
        public void AddChoice(int index, object value, string text)
        {
            m_choices.Add(new choice(index,value, text));
        }
        public void AddWeight(int index,object value, string text)
        {
            m_weights.Add(new choice(index, value, text));
        }
        public string nr
        {
            get
            {
                return identifier;
            }
        }

        /// <summary>
        /// Overridable factory that fills c.Input and optionally c.Label; the base version makes a
        /// radio button showing the choice text for non-negative indices only.
        /// </summary>
        protected virtual void CreateChoice(choice c)
        {
            if (c.index >= 0)
            {
                c.Input = new RadioButton() {Text=c.text };
            }
        }


        private string identifier;
        /// <summary>
        /// Radio buttons are paired with their choice value in buttons so antwort can map between
        /// them; inputs of other types are placed but not registered.
        /// </summary>
        public void InitChoices()
        {
            List<Control> l = new List<Control>();
            foreach (choice x in m_choices)
            {
                CreateChoice(x);
                if (x.Label != null) l.Add(x.Label);
                if (x.Input != null)
                {
                    l.Add(x.Input);
                    if (x.Input is RadioButton)
                        buttons.add((RadioButton)x.Input,x.value);
                }
            }
            // RemarkLines must be set before this call: the remark controls are created only here,
            // yet DoLayout positions both whenever RemarkLines is above zero. A label made earlier
            // through RemarkLabel keeps its text.
            if (m_RemarkLines > 0)
            {
                if (m_RemarkLabel == null)
                { m_RemarkLabel = new Label(); m_RemarkLabel.Size = new Size(40, 20); m_RemarkLabel.Text = "Notiz"; }
                l.Add(m_RemarkLabel);

                if (m_Remark == null)
                {
                    m_Remark = new TextBox();
                }
                l.Add(this.m_Remark);
            }

            GroupBox1.Controls.AddRange(l.ToArray());
        }
        
        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            if (!DesignMode & m_choices.Count != 0)
            {
                this.DoLayout();
            }
        }

        /// <summary>
        /// The title width is what remains of the group box after the number label, the visible
        /// weight box and a 20-pixel margin, but at least 50; a 392-wide box with an 80-wide number
        /// label and hidden weights gives 292. Its height is the measured wrapped height plus 4, at
        /// least 23.
        /// </summary>
        protected virtual void DoLayout()
        {
            Graphics g = this.CreateGraphics();

            int gewichtoffset = gewichtbox.Visible ? gewichtbox.Width + 10 : 0;
            SizeF bounds = new SizeF(Math.Max(50, GroupBox1.Width - Frage.Width - gewichtoffset - 20), 10000);

            // title control
            Titel.Size = new Size((int)Math.Round(bounds.Width), (int)Math.Round(Math.Max(23f, g.MeasureString(Titel.Text, Titel.Font, bounds).Height + 4f)));
            Titel.Location = new Point(112, 10);

            // comment control
            comment.Top = Titel.Bottom + 7;
            // An empty comment collapses to zero height, so the first choice starts 7 pixels below
            // the title plus m_topoffset.
            if (this.comment.Text != "")
            {
                bounds = new SizeF(comment.Width, 10000);
                comment.Height = (int)Math.Round(Math.Max(24, g.MeasureString(comment.Text, comment.Font, bounds).Height + 4));
                comment.Visible = true;
            }
            else
            {
                comment.Height = 0;
                comment.Visible = false;
            }

            int top = comment.Bottom + m_topoffset;
            foreach (choice c in m_choices)
            {
                if (c.Input != null)
                {
                    // Estimates wrapped height: 20 pixels plus 12 for each whole multiple of the
                    // available width the unwrapped text spans. A text 500 wide in a 392-wide box
                    // with offset 0 has 352 available, Int(1.42) is 1, so the height is 32.
                    int height = (int)Math.Round(20 + 12 * Conversion.Int(g.MeasureString(c.Input.Text, c.Input.Font).Width / (GroupBox1.Width - 40 - m_leftoffset)));
                    c.Input.SetBounds(comment.Left + m_leftoffset, top, comment.Width - m_leftoffset, height);
                    if (c.Label != null)
                    {
                        // The label sits at the comment's left edge, level with and as tall as the
                        // input, which is indented by LabelOffset.
                        c.Label.Location = new Point(comment.Left, top);
                        c.Label.Height = c.Input.Height;
                    }
                    top += height;
                }


            }
            // More than one line makes the box multiline with a vertical scroll bar; each line
            // adds 20 pixels.
            if (m_RemarkLines > 0)
            {
                m_RemarkLabel.Left = comment.Left;
                m_RemarkLabel.Top = top;
                m_Remark.Top = top;
                m_Remark.Left = m_RemarkLabel.Right;
                m_Remark.Width = comment.Width - m_RemarkLabel.Width;
                if (m_RemarkLines > 1)
                {
                    m_Remark.Multiline = true; m_Remark.ScrollBars = ScrollBars.Vertical;
                }
                m_Remark.Height = m_RemarkLines * 20;
                top += m_Remark.Height;
            }
            // The control ends 4 pixels below the group box, which ends 4 below the last element,
            // so a top-docked stack reflows when content grows.
            GroupBox1.Height = top + 4;
            GroupBox1.Width = Width - 4;
            GroupBox1.Location = new Point(2, 0);
            Height = GroupBox1.Bottom + 4;
            g.Dispose();
        }


        /// <summary>
        /// Clearing first keeps repeated calls from duplicating items. Non-negative weights are
        /// listed in the order added, so gewicht works when their indices run 0, 1, 2 in that
        /// order.
        /// </summary>
        public void InitWeights()
        {
            gewichtbox.Visible = true;
            gewichtbox.Items.Clear();
            foreach (choice c in m_weights)
            {
                if (c.index >= 0)
                    gewichtbox.Items.Add(c.text);
            }
        }

        public object gewicht
        {
            get
            {
                // With nothing selected SelectedIndex is -1, so a weight with index -1 is returned
                // then; otherwise no match gives null.
                if (m_weights.Count > 0)
                {
                    foreach (choice c in m_weights)
                    {
                        if (c.index == gewichtbox.SelectedIndex)
                            return c.value;
                    }
                }
                return null;
            }
            set
            {
                if (m_weights.Count > 0)
                {
                    foreach (choice c in m_weights)
                    {
                        // Uses Visual Basic object equality with binary string comparison; an
                        // unmatched value clears the selection, and with no weights the setter
                        // does nothing.
                        if (Operators.ConditionalCompareObjectEqual(c.value, value, false))
                        {
                            gewichtbox.SelectedIndex = c.index;
                            return;
                        }
                    }
                    gewichtbox.SelectedIndex = -1;
                }
            }
        }

        protected RadioCollection<object> buttons;

        public object antwort
        {
            // Only when buttons.check yields null does the getter fall back to a choice with index
            // -1, the last one if several exist.
            get
            {
                object ret = buttons.check;
                if (ret == null)
                {
                    foreach (choice c in m_choices)
                    {
                        if (c.index == -1)
                            ret = c.value;
                    }
                }
                return ret;
            }
            set
            {
                buttons.check = value;
            }
        }
        /// <summary>
        /// Indent of choice inputs, leaving room for choice labels; it also narrows the width used
        /// to estimate input height.
        /// </summary>
        protected int m_leftoffset;

        protected int m_topoffset;
        public int LabelOffset
        {
            get
            {
                return m_leftoffset;
            }
            set
            {
                m_leftoffset = value;
            }
        }

        protected TextBox m_Remark;
        protected Label m_RemarkLabel;
        protected int m_RemarkLines;
        public string Remark
        {
            // m_Remark exists only after InitChoices ran with RemarkLines above zero; without it
            // the remark is null and setting it does nothing.
            get { return m_Remark?.Text; }
            set { if (m_Remark != null) m_Remark.Text = value; }
        }
        /// <summary>
        /// Creating the label here lets a caller set its text before InitChoices, which then keeps
        /// it instead of the default.
        /// </summary>
        public string RemarkLabel
        {
            get { return m_RemarkLabel?.Text; }
            set
            {
                if (m_RemarkLabel == null)
                { m_RemarkLabel = new Label(); m_RemarkLabel.Size = new Size(40, 20); }
                m_RemarkLabel.Text = value;
            }
        }
        public int RemarkLines {
            get { return m_RemarkLines; }
            set { m_RemarkLines = value; }
        }
	}
}
