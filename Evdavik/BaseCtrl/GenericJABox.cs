/*
 * Stacks child controls down a group box one row at a time, keeping a list of row heights in the
 * same order as the Controls collection. AddLine and AddSeparator place each row at a running top
 * offset and grow the box to fit; Clear resets the offset and heights. HiddenLines hides rows by
 * Tag and packs the visible ones again. The align methods pass a layout object on to children that
 * implement IFormAlign.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Evdavik.BaseCtrl
{
	//'Classe créée pour remplacer les panels dans l'application. Ajoute les fonctions 
	//'nécessaires au positionnement
	public partial class GenericJABox : System.Windows.Forms.GroupBox, IFormAlign
	{
		protected string[] m_HiddenLines;
		protected List<int> m_lineheight;
		protected int m_tabcount;
		protected int m_topposition;

		//'ajoute une ligne de contrôle.
		//'PARAMETERS: c un contrôle,
		//'            lineheight la hauteur de la ligne
		public void AddLine(Control c, int lineheight)
		{
			c.Location = new Point(4, m_topposition);
			c.TabIndex = m_tabcount;
			this.Controls.Add(c);
			m_lineheight.Add(lineheight);
			// The box only grows, keeping a 4 px margin: a control at left 4 and width 300 needs
			// width 308.
			if ((c.Left + c.Width + 4 > this.Width))
				this.Width = c.Left + c.Width + 4;
			if ((c.Top + c.Height + 4 > this.Height))
				this.Height = c.Top + c.Height + 4;
			m_topposition += lineheight;
			m_tabcount += 1;
		}

		public void AddSeparator(string text = "")
		{
			SeparatorLine c = new SeparatorLine(text);
			c.Location = new Point(0, m_topposition + 4);
			c.Width = this.Width - 1;
			this.Controls.Add(c);
			// A separator with text takes a 22 px row and one without takes 10 px; it is drawn 4
			// px into that row.
			m_lineheight.Add(text != "" ? 22 : 10);
			m_topposition += text != "" ? 22 : 10;
		}

		public void Clear()
		{
			this.Controls.Clear();
			m_topposition = 14;
			m_lineheight.Clear();
		}

		public Control FindControl(string name)
		{
			foreach (Control c in this.Controls)
			{
				if (c.Name == name)
				{
					return c;
				}
			}
			return null;
		}
		//'cache la ligne dont le tag est spécifié
		[Browsable(false), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public string[] HiddenLines
		{
			get
			{
				return m_HiddenLines;
			}
			set
			{
				m_HiddenLines = value;
				foreach (Control c in this.Controls)
				{
					c.Visible = true;
				}
				if ((value != null))
				{
					if ((value.Length > 0))
					{
						foreach (Control c in this.Controls)
						{
							foreach (string s in value)
							{
								// Matches only when the Tag equals this string, so rows without a
								// string Tag are never hidden.
								if (s.Equals(c.Tag))
								{
									c.Visible = false;
								}
							}
						}
					}
				}
				m_topposition = 14;
				// Index i must line up with m_lineheight, so every child must come from AddLine or
				// AddSeparator. Hidden rows add no height.
				for (int i = 0; i < this.Controls.Count; i++)
				{
					if (this.Controls[i].Visible == true)
					{
						this.Controls[i].Top = m_topposition;
						m_topposition += m_lineheight[i];
					}
				}
				this.Height = m_topposition + 4;
			}
		}
		public void SetFormAlign(FormAlignLayout pfl)
		{
			// Children read this width as their parent width while aligning; it is popped once
			// they are done.
			pfl.ParentWidth.Push(this.Width);
			foreach (Control c in this.Controls)
			{
				if (c is IFormAlign)
				{
					((IFormAlign)c).SetFormAlign(pfl);
				}
			}
			pfl.ParentWidth.Pop();
			// Unless anchored right, the width follows the last column's right edge plus 8 px.
			if ((this.Anchor & AnchorStyles.Right) == 0)
			{
				this.Width = pfl.LastColumn.AbsoluteRight + 8;
			}
		}
		public void GetFormAlign(FormAlignLayout pfl)
		{
			foreach (Control c in this.Controls)
			{
				if (c is IFormAlign)
				{
					((IFormAlign)c).GetFormAlign(pfl);
				}
			}
		}
	}
}
