/*
 * Serves as a base user control that paints a shared background: either a static image or a
 * vertical gradient between two static colours. Setting any of these static values raises a static
 * event, and every live instance answers it by invalidating itself. It also has recursive helpers
 * that disable child controls, either always or only when the static demo flag is set. Each
 * instance also exposes a DPI scale cached once for all instances and a paint lock that suspends
 * layout.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Evdavik.BaseCtrl
{
    public partial class BaseControl : UserControl
    {
        public delegate void DefaultBackgroundChangedEventHandler();
        public static event DefaultBackgroundChangedEventHandler DefaultBackgroundChanged;

        [Evdavik.GlobalRes.ExternalSwitchAttribute("Hintergrundbild", Category = "Application;Farben")]
        public static System.Drawing.Image DefaultBackgroundImage
        {
            get
            {
                return BaseControl.defaultbackground;
            }
            set
            {
                BaseControl.defaultbackground = value;

                // The event fires on every assignment, even when the new value equals the old one,
                // so each subscribed control repaints.
                if (DefaultBackgroundChanged != null)
                    DefaultBackgroundChanged();
            }
        }

        [Evdavik.GlobalRes.ExternalSwitchAttribute("Farbverlauf von", Category = "Application;Farben")]
        public static System.Drawing.Color FromColor
        {
            get
            {
                return m_fromcolor;
            }
            set
            {
                m_fromcolor = value;

                if (DefaultBackgroundChanged != null)
                    DefaultBackgroundChanged();
            }
        }

        [Evdavik.GlobalRes.ExternalSwitchAttribute("Farbverlauf nach", Category = "Application;Farben")]
        public static System.Drawing.Color ToColor
        {
            get
            {
                return m_tocolor;
            }
            set
            {
                m_tocolor = value;

                if (DefaultBackgroundChanged != null)
                    DefaultBackgroundChanged();
            }
        }

        [Evdavik.GlobalRes.ExternalSwitchAttribute("Demo Version")]
        public static bool isdemoversion = false;


        protected bool m_lockpaint;

        /// <summary>
        /// Both colours stay default(Color) until assigned, and the gradient is built from whatever
        /// they hold.
        /// </summary>
        private static System.Drawing.Color m_fromcolor;
        private static System.Drawing.Color m_tocolor;

        protected static System.Drawing.Image defaultbackground = null;

        /// <summary>
        /// This is shared by every instance; an empty size means not yet measured, so the first
        /// GDIScale read fixes it for all controls.
        /// </summary>
        private static System.Drawing.SizeF m_scale = new System.Drawing.SizeF();

        public BaseControl()
        {
            InitializeComponent();

            // The image is copied only at construction; a later DefaultBackgroundImage change only
            // invalidates existing controls and does not set their BackgroundImage.
            if (defaultbackground != null)
            {
	            BackgroundImage = defaultbackground;
            }

            // The static event keeps a reference to every instance until it is disposed, so each
            // one repaints whenever the background image or gradient colours change.
            DefaultBackgroundChanged += OnDefaultBackgroundChanged;
        }

        public static void DisableControl(Control root)
        {
            foreach (Control c in root.Controls)
            {
                // Labels and group boxes keep their state, but the recursion still descends into
                // them, so inputs inside a group box are disabled too.
                if (!(c is System.Windows.Forms.Label || c is System.Windows.Forms.GroupBox))
                    c.Enabled = false;

                DisableControl(c);
            }
        }

        protected void DisableDemo()
        {
            DisableDemo(this);
        }

        public static void DisableDemo(Control root)
        {
            // When the flag is false the whole tree is left untouched.
            if (isdemoversion)
            {
                foreach (Control c in root.Controls)
                {
                    if (!(c is System.Windows.Forms.Label || c is System.Windows.Forms.GroupBox))
                        c.Enabled = false;

                    DisableDemo(c);
                }
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (!m_lockpaint)
                base.OnPaint(e);
        }

        // see http://msdn.microsoft.com/en-us/library/system.windows.forms.control.paint.aspx
        protected override void OnPaintBackground(PaintEventArgs pevent)
        {
            if (!m_lockpaint)
            {
                base.OnPaintBackground(pevent);

                Cursor.Hide();

                if (BackgroundImage == null)
                {
                    // The brush is anchored at AutoScrollPosition with a 400-pixel height, so the
                    // gradient tiles mirrored every 400 pixels and scrolls with the content. For
                    // example, at scroll Y = -150 the first tile starts 150 pixels above the
                    // client top. Only the clip rectangle is filled.
                    using (Brush b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(AutoScrollPosition.X, AutoScrollPosition.Y, 100, 400),
                        m_fromcolor, m_tocolor, LinearGradientMode.Vertical)
                    {
                        GammaCorrection = true,
                        WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipXY
                    })
                    pevent.Graphics.FillRectangle(b, pevent.ClipRectangle);
                }

                Cursor.Show();
            }
        }

        protected void OnDefaultBackgroundChanged()
        {
            this.Invalidate();
        }


        public System.Drawing.SizeF GDIScale
        {
            get
            {
                if (m_scale.IsEmpty)
                {
                    using (Graphics g = CreateGraphics())
                    {
                        // The scale is relative to 96 DPI; for example, 144 DPI gives 1.5 on each
                        // axis.
                        m_scale = new SizeF(g.DpiX / 96.0F, g.DpiY / 96.0F);
                    }
                }

                return m_scale;
            }
        }

        protected bool LockPaint
        {
            get
            {
                return m_lockpaint;
            }
            set
            {
                // Repeating the current value does nothing, which keeps SuspendLayout and
                // ResumeLayout paired. ResumeLayout(false) does not force an immediate layout
                // pass.
                if (value != m_lockpaint)
                {
                    if (value)
                        SuspendLayout();
                    else
                        ResumeLayout(false);

                    m_lockpaint = value;
                }
            }
        }

    }


    
}
