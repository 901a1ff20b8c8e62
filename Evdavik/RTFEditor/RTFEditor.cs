/*
 * Wraps a RichTextBox in a user control with a formatting toolbar. Toolbar handlers write bold,
 * italic, underline, font, alignment, script, indent, bullets and colours into the current
 * selection, and TextBox_SelectionChanged reads the selection's formatting back into the buttons
 * and combos. Superscript and subscript text is drawn 4 points smaller with a character offset of
 * plus or minus 4, and both directions add or subtract those 4 points so the size combo keeps
 * showing the base size. Tooltips are reloaded from GeneralStringTable at construction and again
 * each time the resource culture changes.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;

namespace RTFEditor
{
    public partial class RTFEditor : UserControl
    {
        /// <summary>
        /// Set only while one script handler unchecks the other button, so any script handler
        /// raised by that uncheck skips its own UpdateBaseLine call.
        /// </summary>
        protected bool m_baselineset;
        /// <summary>
        /// Backing fields for StandardBackColor and StandardTextColor, whose setters also repaint
        /// the colour stripe on the matching split button.
        /// </summary>
        Color m_StandardBackColor;
        Color m_StandardTextColor;
        
        public RTFEditor()
        {
            InitializeComponent();
            // Adds every installed font family and selects Verdana as it is added; if Verdana is
            // not installed, no font name is selected and UpdateTextFont does nothing until the
            // user picks one.
            foreach (FontFamily family in FontFamily.Families)
            {
                if (family.Name.Equals("Verdana"))
                    m_FontName.SelectedIndex = m_FontName.Items.Add(family.Name);
                else
                    m_FontName.Items.Add(family.Name);
            }
            // Selects "10". With Verdana already selected, this applies Verdana 10 to the box,
            // because UpdateTextFont had returned early while the size combo was still empty.
            m_FontSize.SelectedIndex = 2;
            // The setters paint the default colours onto the two split-button images.
            StandardBackColor = Color.Yellow;
            StandardTextColor = Color.Red;
            OnCultureChanged();

            // Reloads the tooltips whenever the shared resource culture changes.
            Evdavik.GlobalRes.Resources.ResourceCultureChanged += OnCultureChanged;  //Workaround 06.03.2008 - Yet no better idea.
        }


        /// <summary>
        /// Mirrors the selection's formatting into the toolbar. Assigning a different Checked value
        /// raises that button's handler, which writes the value back to the selection.
        /// </summary>
        private void TextBox_SelectionChanged(object sender, EventArgs e)
        {
            m_CenterAlign.Checked = TextBox.SelectionAlignment == HorizontalAlignment.Center;
            m_LeftAlign.Checked = TextBox.SelectionAlignment == HorizontalAlignment.Left;
            m_RightAlign.Checked = TextBox.SelectionAlignment == HorizontalAlignment.Right;

            // SelectionFont is null when the selection spans more than one font, so the style
            // buttons are cleared.
            if (TextBox.SelectionFont != null)
            {
                m_Bold.Checked = TextBox.SelectionFont.Bold;
                m_Italic.Checked = TextBox.SelectionFont.Italic;
                m_Underline.Checked = TextBox.SelectionFont.Underline;

                // Undoes the script shrink for display: a 6 pt superscript is shown as 10. A size
                // not in the list, such as 11, gives index -1, so the combo is cleared and shows
                // "11" as free text.
                float size = TextBox.SelectionFont.Size;
                if (TextBox.SelectionCharOffset != 0)
                    size += 4;
                int pos = m_FontSize.Items.IndexOf(size.ToString());
                m_FontSize.SelectedIndex = pos;
                if (pos < 0)
                    m_FontSize.Text = size.ToString();

                // A family that is not in the list clears the font name combo.
                pos = m_FontName.Items.IndexOf(TextBox.SelectionFont.FontFamily.Name);
                m_FontName.SelectedIndex = pos;
            }
            else
            {
                m_Bold.Checked = false;
                m_Italic.Checked = false;
                m_Underline.Checked = false;
            }
            m_SubScript.Checked = TextBox.SelectionCharOffset < 0;
            m_SuperScript.Checked = TextBox.SelectionCharOffset > 0;
        }

        /// <summary>
        /// Builds the style from all three toggle buttons together, so the last click does not
        /// discard the other two flags. Family and size are kept, and a mixed-font selection is
        /// left unchanged.
        /// </summary>
        private void UpdateTextStyles()
        {
            FontStyle style = FontStyle.Regular;
            if (m_Bold.Checked)
                style |= FontStyle.Bold;
            if (m_Italic.Checked)
                style |= FontStyle.Italic;
            if (m_Underline.Checked)
                style |= FontStyle.Underline;
            if (TextBox.SelectionFont != null)
            {
                TextBox.SelectionFont = new Font(TextBox.SelectionFont, style);
            }
            TextBox.Focus();
        }

        /// <summary>
        /// Parses the size from the combo's text. For example, with the combo at 10 and a non-zero
        /// offset, the new font is 6 pt.
        /// </summary>
        private void UpdateTextFont()
        {
            if (m_FontName.SelectedIndex == -1 || m_FontSize.SelectedIndex == -1)
                return;

            FontStyle style = TextBox.SelectionFont != null ? TextBox.SelectionFont.Style : FontStyle.Regular;
            string name = m_FontName.Text;
            // Superscript and subscript text stays 4 points below the size the combo shows.
            float size = float.Parse(m_FontSize.Text) - (TextBox.SelectionCharOffset != 0 ? 4 : 0);
            TextBox.SelectionFont = new Font(name, size, style);
            TextBox.Focus();
        }


        private void BoldtoolStrip_CheckedChanged(object sender, EventArgs e)
        {
            UpdateTextStyles();
        }

        private void ItalictoolStrip_CheckedChanged(object sender, EventArgs e)
        {
            UpdateTextStyles();
        }

        private void FontNametoolStrip_SelectedIndexChanged(object sender, EventArgs e)
        {
            UpdateTextFont();
        }

        private void FontSizetoolStrip_SelectedIndexChanged(object sender, EventArgs e)
        {
            UpdateTextFont();
        }

        /// <summary>
        /// The three alignment buttons act as a radio group: checking one sets the alignment and
        /// unchecks the other two, while unchecking a button leaves the alignment as it is.
        /// </summary>
        private void LefttoolStrip_CheckedChanged(object sender, EventArgs e)
        {
            if (m_LeftAlign.Checked)
            {
                TextBox.SelectionAlignment = HorizontalAlignment.Left;
                m_CenterAlign.Checked = false;
                m_RightAlign.Checked = false;
            }
            TextBox.Focus();
        }

        private void CentertoolStrip_CheckedChanged(object sender, EventArgs e)
        {
            if (m_CenterAlign.Checked)
            {
                    TextBox.SelectionAlignment = HorizontalAlignment.Center;
                m_LeftAlign.Checked = false;
                m_RightAlign.Checked = false;
            }
            TextBox.Focus();
        }

        private void RighttoolStrip_CheckedChanged(object sender, EventArgs e)
        {
            if (m_RightAlign.Checked)
            {
                TextBox.SelectionAlignment = HorizontalAlignment.Right;
                m_CenterAlign.Checked = false;
                m_LeftAlign.Checked = false;
            }
            TextBox.Focus();
        }

        private void JustifytoolStrip_CheckedChanged(object sender, EventArgs e)
        {
        }

        private void UnderlineToolStrip_CheckedChanged(object sender, EventArgs e)
        {
            UpdateTextStyles();
        }

        /// <summary>
        /// Decides whether the font is at base size by comparing it with the combo. Checking
        /// superscript at 10 pt gives a 6 pt font with offset 4; unchecking it restores 10 pt and
        /// offset 0. Switching from superscript to subscript keeps 6 pt and only sets the offset to
        /// -4.
        /// </summary>
        private void UpdateBaseLine()
        {
            int pos = 0;
            if (m_SuperScript.Checked)
                pos = 4;
            else
                if (m_SubScript.Checked)
                    pos = -4;
            if (TextBox.SelectionFont != null)
            {
                bool baseline = TextBox.SelectionFont.Size == float.Parse(m_FontSize.Text);
                if (baseline && pos != 0)
                {
                    TextBox.SelectionFont = new Font(TextBox.SelectionFont.FontFamily,
                      TextBox.SelectionFont.Size - 4,
                      TextBox.SelectionFont.Style);
                }
                if (!baseline && pos == 0)
                {
                    TextBox.SelectionFont = new Font(TextBox.SelectionFont.FontFamily,
                      float.Parse(m_FontSize.Text),
                      TextBox.SelectionFont.Style);
                }
            }
            TextBox.SelectionCharOffset = pos;
        }

        /// <summary>
        /// Applies the step only if the result is not negative: an indent of 10 with a step of -20
        /// stays at 10.
        /// </summary>
        private void UpdateIndent(int modifyBy)
        {
            int newIndent = TextBox.SelectionIndent;
            newIndent += modifyBy;
            if (newIndent >= 0)
            {
                TextBox.SelectionIndent = newIndent;
            }
        }

        private void UpdateBullet(int modifyBy)
        {

        }


        /// <summary>
        /// Keeps superscript and subscript mutually exclusive by unchecking subscript under the
        /// guard flag, then reapplies the baseline.
        /// </summary>
        private void m_SuperScript_CheckedChanged(object sender, EventArgs e)
        {
            if (!m_baselineset)
            {
                if (m_SuperScript.Checked && m_SubScript.Checked)
                {
                    m_baselineset = true;
                    m_SubScript.Checked = false;
                    m_baselineset = false;
                }
                UpdateBaseLine();
            }
        }

        /// <summary>
        /// Subscript is wired to Click rather than CheckedChanged, but it keeps the same
        /// exclusivity with superscript.
        /// </summary>
        private void m_SubScript_Click(object sender, EventArgs e)
        {
            if (!m_baselineset)
            {
                if (m_SubScript.Checked && m_SuperScript.Checked)
                {
                    m_baselineset = true;
                    m_SuperScript.Checked = false;
                    m_baselineset = false;
                }
                UpdateBaseLine();
            }
        }

        private void m_unindent_Click(object sender, EventArgs e)
        {
            // Indent changes in steps of 20 in the units of RichTextBox.SelectionIndent.
            UpdateIndent(-20);
        }

        private void m_indent_Click(object sender, EventArgs e)
        {
            UpdateIndent(20);
        }

        private void m_NumberedBullets_CheckedChanged(object sender, EventArgs e)
        {

        }

        private void m_SimpleBullets_CheckedChanged(object sender, EventArgs e)
        {
            // Turns bullets on or off for the selected paragraphs to match the toggle state.
            TextBox.SelectionBullet = m_SimpleBullets.Checked;
        }

        private void TextBox_TextChanged(object sender, EventArgs e)
        {
            OnTextChanged(e);  //leite TextChanged vom RichTextBox-Control an den Benutzer des RTF-Controls weiter.
        }

        /// <summary>
        /// Reads and writes the plain text of the inner RichTextBox rather than the user control's
        /// own Text.
        /// </summary>
        public string Text
        {
            get
            {
                return TextBox.Text;
            }
            set
            {
                TextBox.Text = value;
            }
        }

        /// <summary>
        /// Exposes the complete formatted content of the inner box as RTF markup.
        /// </summary>
        public string Rtf
        {
            get
            {
                return TextBox.Rtf;
            }
            set
            {
                TextBox.Rtf = value;
            }
        }

        /// <summary>
        /// The button part applies the stored colour; the arrow part opens a colour dialog through
        /// DropDownOpening.
        /// </summary>
        private void m_ForeColor_ButtonClick(object sender, EventArgs e)
        {
            TextBox.SelectionColor = StandardTextColor;
        }

        private void m_BackColor_ButtonClick(object sender, EventArgs e)
        {
                TextBox.SelectionBackColor = StandardBackColor;
        }

        /// <summary>Gets or sets the color that is supposed to be applied to the selected text when the user presses the m_BackColor button</summary>
        protected Color StandardBackColor
        {
            get { return m_StandardBackColor; }
            set { m_StandardBackColor = value; ChangeButtonColor(m_BackColor, value); }
        }
        /// <summary> Gets or sets the color that is supposed to be applied when a user presses the m_ForeColor button </summary>
        protected Color StandardTextColor
        {
            get { return m_StandardTextColor; }
            set { m_StandardTextColor = value; ChangeButtonColor(m_ForeColor, value); }
        }

        /// <summary> Changes appearance of the specified button to reflect the new color. </summary>
        /// <param name="btn">the button to change</param>
        /// <param name="newColor">the new color of the button</param>
        protected void ChangeButtonColor(ToolStripSplitButton btn, Color newColor)
        {
            // Draws the colour into the button's existing image in place, as a stripe 16 pixels
            // wide and 4 high starting at row 12, then invalidates the button so it repaints.
            Image bm = btn.Image;
            Graphics gr = Graphics.FromImage(bm);
            using (SolidBrush b = new SolidBrush(newColor))
                gr.FillRectangle(b, 0, 12, 16, 4);
            gr.Dispose();
            btn.Image = bm;
            btn.Invalidate();
        }

        /// <summary>
        /// On OK, stores the chosen colour as the new default, which repaints the stripe, and
        /// applies it to the selection; on Cancel, nothing changes.
        /// </summary>
        private void m_ForeColor_DropDownOpening(object sender, EventArgs e)
        {
            using (ColorDialog cd = new ColorDialog())
            if (cd.ShowDialog() == DialogResult.OK)
            {
                StandardTextColor = cd.Color;
                TextBox.SelectionColor = StandardTextColor;
            }
        }

        private void m_BackColor_DropDownOpening(object sender, EventArgs e)
        {
            using (ColorDialog cd = new ColorDialog())
            if (cd.ShowDialog() == DialogResult.OK)
            {
                StandardBackColor = cd.Color;
                TextBox.SelectionBackColor = StandardBackColor;
            }
        }

        /// <summary>Update all text of the control to the current culture. </summary>
        void OnCultureChanged()
        {
            // Builds a fresh string table on each call. Any failure is reported, and the tooltips
            // set before the failure stay in place.
            try
            {
                GeneralStringTable strings = new GeneralStringTable();
                m_FontName.ToolTipText = strings["Fontname"];
                m_FontSize.ToolTipText = strings["FontSize"];
                m_Bold.ToolTipText = strings["Bold"];
                m_Italic.ToolTipText = strings["Italic"];
                m_Underline.ToolTipText = strings["Underline"];
                m_indent.ToolTipText = strings["Indent"] ;
                m_unindent.ToolTipText = strings["Unindent"];
                m_SimpleBullets.ToolTipText = strings["Bullets"];
                m_SubScript.ToolTipText = strings["subscript"];
                m_SuperScript.ToolTipText = strings["superscript"];
                m_ForeColor.ToolTipText = strings["forecolor"];
                m_BackColor.ToolTipText = strings["backcolor"];

                // Replaces the bold button's image with an icon loaded from the string table.
                m_Bold.Image = strings.LoadIcon("Fett");
            }
            catch (Exception e)
            {
                Evdavik.ErrorHandler.ReportError(e);
            }
        }
    }
    /// <summary>
    /// Binds the StringTable base class to the named resource set in this assembly.
    /// </summary>
    internal class GeneralStringTable : Evdavik.GlobalRes.StringTable
    {
        public GeneralStringTable()
      : base("Evdavik.BaseCtrl.RTFStrings", Assembly.GetExecutingAssembly()) { }
        /// <summary>Opens the standard string table.</summary>
        public static GeneralStringTable Load
        {
            // Returns a new instance on each access.
            get { return new GeneralStringTable(); }
        }
    }
}
