namespace RTFEditor
{
    partial class RTFEditor
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RTFEditor));
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.m_FontName = new System.Windows.Forms.ToolStripComboBox();
            this.m_FontSize = new System.Windows.Forms.ToolStripComboBox();
            this.m_Bold = new System.Windows.Forms.ToolStripButton();
            this.m_Italic = new System.Windows.Forms.ToolStripButton();
            this.m_Underline = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.m_ForeColor = new System.Windows.Forms.ToolStripSplitButton();
            this.m_BackColor = new System.Windows.Forms.ToolStripSplitButton();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.m_LeftAlign = new System.Windows.Forms.ToolStripButton();
            this.m_CenterAlign = new System.Windows.Forms.ToolStripButton();
            this.m_RightAlign = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.m_SuperScript = new System.Windows.Forms.ToolStripButton();
            this.m_SubScript = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.m_SimpleBullets = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.m_indent = new System.Windows.Forms.ToolStripButton();
            this.m_unindent = new System.Windows.Forms.ToolStripButton();
            this.TextBox = new System.Windows.Forms.RichTextBox();
            this.toolStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.m_FontName,
            this.m_FontSize,
            this.m_Bold,
            this.m_Italic,
            this.m_Underline,
            this.toolStripSeparator1,
            this.m_ForeColor,
            this.m_BackColor,
            this.toolStripSeparator5,
            this.m_LeftAlign,
            this.m_CenterAlign,
            this.m_RightAlign,
            this.toolStripSeparator2,
            this.m_SuperScript,
            this.m_SubScript,
            this.toolStripSeparator3,
            this.m_SimpleBullets,
            this.toolStripSeparator4,
            this.m_indent,
            this.m_unindent});
            this.toolStrip1.Location = new System.Drawing.Point(0, 0);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.Size = new System.Drawing.Size(812, 28);
            this.toolStrip1.TabIndex = 0;
            this.toolStrip1.Text = "toolStrip1";
            // 
            // m_FontName
            // 
            this.m_FontName.Name = "m_FontName";
            this.m_FontName.Size = new System.Drawing.Size(160, 28);
            this.m_FontName.SelectedIndexChanged += new System.EventHandler(this.FontNametoolStrip_SelectedIndexChanged);
            // 
            // m_FontSize
            // 
            this.m_FontSize.Items.AddRange(new object[] {
            "6",
            "8",
            "10",
            "12",
            "14",
            "16",
            "18",
            "20",
            "22"});
            this.m_FontSize.Name = "m_FontSize";
            this.m_FontSize.Size = new System.Drawing.Size(99, 28);
            this.m_FontSize.SelectedIndexChanged += new System.EventHandler(this.FontSizetoolStrip_SelectedIndexChanged);
            // 
            // m_Bold
            // 
            this.m_Bold.CheckOnClick = true;
            this.m_Bold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.m_Bold.Image = ((System.Drawing.Image)(resources.GetObject("m_Bold.Image")));
            this.m_Bold.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_Bold.Name = "m_Bold";
            this.m_Bold.Size = new System.Drawing.Size(23, 25);
            this.m_Bold.ToolTipText = "Fett";
            this.m_Bold.CheckedChanged += new System.EventHandler(this.BoldtoolStrip_CheckedChanged);
            // 
            // m_Italic
            // 
            this.m_Italic.CheckOnClick = true;
            this.m_Italic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.m_Italic.Image = ((System.Drawing.Image)(resources.GetObject("m_Italic.Image")));
            this.m_Italic.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_Italic.Name = "m_Italic";
            this.m_Italic.Size = new System.Drawing.Size(23, 25);
            this.m_Italic.ToolTipText = "Kursiv";
            this.m_Italic.CheckedChanged += new System.EventHandler(this.ItalictoolStrip_CheckedChanged);
            // 
            // m_Underline
            // 
            this.m_Underline.CheckOnClick = true;
            this.m_Underline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.m_Underline.Image = ((System.Drawing.Image)(resources.GetObject("m_Underline.Image")));
            this.m_Underline.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.m_Underline.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_Underline.Name = "m_Underline";
            this.m_Underline.Size = new System.Drawing.Size(25, 25);
            this.m_Underline.ToolTipText = "Unterstrichen";
            this.m_Underline.CheckedChanged += new System.EventHandler(this.UnderlineToolStrip_CheckedChanged);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 28);
            // 
            // m_ForeColor
            // 
            this.m_ForeColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.m_ForeColor.Image = ((System.Drawing.Image)(resources.GetObject("m_ForeColor.Image")));
            this.m_ForeColor.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.m_ForeColor.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_ForeColor.Name = "m_ForeColor";
            this.m_ForeColor.Size = new System.Drawing.Size(32, 25);
            this.m_ForeColor.ToolTipText = "Schriftfarbe";
            this.m_ForeColor.ButtonClick += new System.EventHandler(this.m_ForeColor_ButtonClick);
            this.m_ForeColor.DropDownOpening += new System.EventHandler(this.m_ForeColor_DropDownOpening);
            // 
            // m_BackColor
            // 
            this.m_BackColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.m_BackColor.Image = ((System.Drawing.Image)(resources.GetObject("m_BackColor.Image")));
            this.m_BackColor.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.m_BackColor.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_BackColor.Name = "m_BackColor";
            this.m_BackColor.Size = new System.Drawing.Size(32, 25);
            this.m_BackColor.ToolTipText = "Hintergrundfarbe";
            this.m_BackColor.ButtonClick += new System.EventHandler(this.m_BackColor_ButtonClick);
            this.m_BackColor.DropDownOpening += new System.EventHandler(this.m_BackColor_DropDownOpening);
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            this.toolStripSeparator5.Size = new System.Drawing.Size(6, 28);
            // 
            // m_LeftAlign
            // 
            this.m_LeftAlign.CheckOnClick = true;
            this.m_LeftAlign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.m_LeftAlign.Image = ((System.Drawing.Image)(resources.GetObject("m_LeftAlign.Image")));
            this.m_LeftAlign.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.m_LeftAlign.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_LeftAlign.Name = "m_LeftAlign";
            this.m_LeftAlign.Size = new System.Drawing.Size(25, 25);
            this.m_LeftAlign.ToolTipText = "Linksbündig";
            this.m_LeftAlign.CheckedChanged += new System.EventHandler(this.LefttoolStrip_CheckedChanged);
            // 
            // m_CenterAlign
            // 
            this.m_CenterAlign.CheckOnClick = true;
            this.m_CenterAlign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.m_CenterAlign.Image = ((System.Drawing.Image)(resources.GetObject("m_CenterAlign.Image")));
            this.m_CenterAlign.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.m_CenterAlign.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_CenterAlign.Name = "m_CenterAlign";
            this.m_CenterAlign.Size = new System.Drawing.Size(25, 25);
            this.m_CenterAlign.ToolTipText = "Zentriert";
            this.m_CenterAlign.CheckedChanged += new System.EventHandler(this.CentertoolStrip_CheckedChanged);
            // 
            // m_RightAlign
            // 
            this.m_RightAlign.CheckOnClick = true;
            this.m_RightAlign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.m_RightAlign.Image = ((System.Drawing.Image)(resources.GetObject("m_RightAlign.Image")));
            this.m_RightAlign.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.m_RightAlign.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_RightAlign.Name = "m_RightAlign";
            this.m_RightAlign.Size = new System.Drawing.Size(25, 25);
            this.m_RightAlign.ToolTipText = "Rechtsbündig";
            this.m_RightAlign.CheckedChanged += new System.EventHandler(this.RighttoolStrip_CheckedChanged);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 28);
            // 
            // m_SuperScript
            // 
            this.m_SuperScript.CheckOnClick = true;
            this.m_SuperScript.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.m_SuperScript.Image = ((System.Drawing.Image)(resources.GetObject("m_SuperScript.Image")));
            this.m_SuperScript.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
            this.m_SuperScript.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.m_SuperScript.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_SuperScript.Name = "m_SuperScript";
            this.m_SuperScript.Size = new System.Drawing.Size(25, 25);
            this.m_SuperScript.ToolTipText = "Hochgestellt";
            this.m_SuperScript.CheckedChanged += new System.EventHandler(this.m_SuperScript_CheckedChanged);
            // 
            // m_SubScript
            // 
            this.m_SubScript.CheckOnClick = true;
            this.m_SubScript.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.m_SubScript.Image = ((System.Drawing.Image)(resources.GetObject("m_SubScript.Image")));
            this.m_SubScript.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
            this.m_SubScript.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.m_SubScript.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_SubScript.Name = "m_SubScript";
            this.m_SubScript.Size = new System.Drawing.Size(25, 25);
            this.m_SubScript.ToolTipText = "Tiefgestellt";
            this.m_SubScript.Click += new System.EventHandler(this.m_SubScript_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(6, 28);
            // 
            // m_SimpleBullets
            // 
            this.m_SimpleBullets.CheckOnClick = true;
            this.m_SimpleBullets.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.m_SimpleBullets.Image = ((System.Drawing.Image)(resources.GetObject("m_SimpleBullets.Image")));
            this.m_SimpleBullets.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.m_SimpleBullets.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_SimpleBullets.Name = "m_SimpleBullets";
            this.m_SimpleBullets.Size = new System.Drawing.Size(25, 25);
            this.m_SimpleBullets.ToolTipText = "Aufzählung";
            this.m_SimpleBullets.CheckedChanged += new System.EventHandler(this.m_SimpleBullets_CheckedChanged);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(6, 28);
            // 
            // m_indent
            // 
            this.m_indent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.m_indent.Image = ((System.Drawing.Image)(resources.GetObject("m_indent.Image")));
            this.m_indent.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.m_indent.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_indent.Name = "m_indent";
            this.m_indent.Size = new System.Drawing.Size(25, 25);
            this.m_indent.ToolTipText = "Einrücken";
            this.m_indent.Click += new System.EventHandler(this.m_indent_Click);
            // 
            // m_unindent
            // 
            this.m_unindent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.m_unindent.Image = ((System.Drawing.Image)(resources.GetObject("m_unindent.Image")));
            this.m_unindent.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.m_unindent.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_unindent.Name = "m_unindent";
            this.m_unindent.Size = new System.Drawing.Size(25, 25);
            this.m_unindent.ToolTipText = "Ausrücken";
            this.m_unindent.Click += new System.EventHandler(this.m_unindent_Click);
            // 
            // TextBox
            // 
            this.TextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TextBox.HideSelection = false;
            this.TextBox.Location = new System.Drawing.Point(0, 28);
            this.TextBox.Margin = new System.Windows.Forms.Padding(4);
            this.TextBox.Name = "TextBox";
            this.TextBox.Size = new System.Drawing.Size(812, 157);
            this.TextBox.TabIndex = 1;
            this.TextBox.SelectionChanged += new System.EventHandler(this.TextBox_SelectionChanged);
            this.TextBox.TextChanged += new System.EventHandler(this.TextBox_TextChanged);
            // 
            // RTFEditor
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.TextBox);
            this.Controls.Add(this.toolStrip1);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.MinimumSize = new System.Drawing.Size(267, 74);
            this.Name = "RTFEditor";
            this.Size = new System.Drawing.Size(812, 185);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.RichTextBox TextBox;
        private System.Windows.Forms.ToolStripComboBox m_FontName;
        private System.Windows.Forms.ToolStripComboBox m_FontSize;
        private System.Windows.Forms.ToolStripButton m_Bold;
        private System.Windows.Forms.ToolStripButton m_Italic;
        private System.Windows.Forms.ToolStripButton m_Underline;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton m_LeftAlign;
        private System.Windows.Forms.ToolStripButton m_CenterAlign;
        private System.Windows.Forms.ToolStripButton m_RightAlign;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton m_SuperScript;
        private System.Windows.Forms.ToolStripButton m_SubScript;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripButton m_SimpleBullets;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripButton m_indent;
        private System.Windows.Forms.ToolStripButton m_unindent;
        private System.Windows.Forms.ToolStripSplitButton m_ForeColor;
        private System.Windows.Forms.ToolStripSplitButton m_BackColor;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
    }
}
