/*
 * Connects zoom commands and tool-strip controls to a single IZoomable target. The constructor
 * registers fixed zoom levels and zoom steps with CommandAgent.Main, each wrapped in a ZoomHandler
 * that calls ZoomTo or ZoomIn with its stored factor. The ZoomTarget setter enables or disables
 * those commands and subscribes to ZoomChanged, so the combo box text follows the target's zoom.
 * Text typed into the combo box or the drop-down text box is read as a percentage and clamped
 * before it is applied. The named-area menus are rebuilt each time their drop-down opens.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace Evdavik.Commands
{
    public class ZoomAgent
    {
        #region protected fields

        /// <summary>
        /// The view that every command and control acts on; while it is null, each handler returns
        /// without doing anything.
        /// </summary>
        protected IZoomable m_target;
        /// <summary>
        /// True only while a typed zoom is being assigned, so that OnZoomChanged leaves the combo
        /// box text alone if the target raises ZoomChanged during the assignment.
        /// </summary>
        protected bool m_setting;

        #endregion

        #region public properties

        /// <summary>
        /// Its submenu is cleared and rebuilt from the target's named areas whenever the ZoomButton
        /// drop-down opens.
        /// </summary>
        public ToolStripMenuItem ZoomNamed
        {
            get { return m_ZoomNamed; }
            set { m_ZoomNamed = value; }
        }
        public ToolStripMenuItem ZoomPageWidth
        {
            get { return m_ZoomPageWidth; }
            set { m_ZoomPageWidth = value; }
        }
        public ToolStripMenuItem ZoomWholeWidth
        {
            get { return m_ZoomWholeWidth; }
            set { m_ZoomWholeWidth = value; }
        }
        /// <summary>
        /// Text box in the ZoomButton drop-down; it is loaded with the current zoom when that
        /// drop-down opens and read when Return is pressed.
        /// </summary>
        public ToolStripTextBox ZoomCustom
        {
            get { return m_ZoomCustom; }
            // Unhooks the old box before hooking the new one, so replacing or nulling the item
            // never leaves a duplicate or stale key handler.
            set
            {
                if (m_ZoomCustom != null)
                {
                    m_ZoomCustom.KeyDown -= toolZoomCustom_KeyDown;
                    m_ZoomCustom.KeyUp -= toolZoomCustom_KeyUp;
                }
                m_ZoomCustom = value;
                if (m_ZoomCustom != null)
                {
                    m_ZoomCustom.KeyDown += toolZoomCustom_KeyDown;
                    m_ZoomCustom.KeyUp += toolZoomCustom_KeyUp;
                }
            }
        }
        /// <summary>
        /// The setter swaps the Click handler in the same way as ZoomCustom; a click jumps to the
        /// area named "Home".
        /// </summary>
        public ToolStripButton ZoomHome
        {
            get { return m_ZoomHome; }
            set
            {
                if (m_ZoomHome != null)
                    m_ZoomHome.Click -= toolStripZoomHome_Click;
                m_ZoomHome = value;
                if (m_ZoomHome != null)
                    value.Click += toolStripZoomHome_Click;
            }
        }
        /// <summary>
        /// The button half halves the zoom; before the drop-down half opens, the custom text box
        /// and the named-area submenu are refreshed.
        /// </summary>
        public ToolStripSplitButton ZoomButton
        {
            get { return m_ZoomButton; }
            set
            {
                if (m_ZoomButton != null)
                {
                    m_ZoomButton.ButtonClick -= toolZoomMenu_ButtonClick;
                    m_ZoomButton.DropDownOpening -= toolZoomMenu_DropDownOpening;
                }
                m_ZoomButton = value;
                if (m_ZoomButton != null)
                {
                    m_ZoomButton.ButtonClick += toolZoomMenu_ButtonClick;
                    m_ZoomButton.DropDownOpening += toolZoomMenu_DropDownOpening;
                }
            }
        }
        /// <summary>
        /// The first three drop-down items are kept, and one item per named area is appended below
        /// them on each opening.
        /// </summary>
        public ToolStripDropDownButton ZoomGoToButton
        {
            get { return m_ZoomGoToButton; }
            set
            {
                if (m_ZoomGoToButton != null)
                {
                    m_ZoomGoToButton.DropDownOpening -= toolZoomNamed_DropDownOpening;
                }
                m_ZoomGoToButton = value;
                if (m_ZoomGoToButton != null)
                {
                    m_ZoomGoToButton.DropDownOpening += toolZoomNamed_DropDownOpening;
                }
            }
        }

        #endregion

        #region ToolStrip Items for zoom

        private ToolStripMenuItem m_ZoomNamed;
        private ToolStripMenuItem m_ZoomPageWidth;
        private ToolStripMenuItem m_ZoomWholeWidth;
        private ToolStripTextBox m_ZoomCustom;
        private ToolStripButton m_ZoomHome;
        private ToolStripSplitButton m_ZoomButton;
        private ToolStripDropDownButton m_ZoomGoToButton;
        protected ToolStripComboBox m_combobox;
        /// <summary>
        /// Handlers behind the current named-area menu items; both drop-downs share the list and
        /// clear it before each rebuild.
        /// </summary>
        private List<ZoomHandler<string>> m_NamedZoomHandler;

        /// <summary>
        /// These bounds apply only to typed values, so fixed levels and steps can fall outside
        /// them: Zoom1 sets 0.01, and ZoomIn2 from 4 gives 8.
        /// </summary>
        protected float m_minvalue = 0.1F;
        protected float m_maxvalue = 4f;

        #endregion

        #region Construction

        /// <summary>
        /// Each table entry becomes a command whose handler passes the entry's factor along, so
        /// "Zoom150" sets the zoom to 1.5 and "ZoomOut2" multiplies it by 0.5; until a target is
        /// set, these handlers do nothing.
        /// </summary>
        public ZoomAgent()
        {
            m_setting = false;
            ZoomHandler<float>.ZoomDelegate tofunction = ZoomTo;
            foreach (KeyValuePair<string, float> z in m_ZoomToCommands)
                CommandAgent.Main.SetCommand(z.Key, new ZoomHandler<float>(tofunction, z.Value).Handler());
            ZoomHandler<float>.ZoomDelegate infunction = ZoomIn;
            foreach (KeyValuePair<string, float> z in m_ZoomInCommands)
                CommandAgent.Main.SetCommand(z.Key, new ZoomHandler<float>(infunction, z.Value).Handler());
            CommandAgent.Main.SetCommand("ZoomSaveAs", toolStripZoomSaveAs_Click);
            CommandAgent.Main.SetCommand("ZoomOrganize", toolStripZoomOrganize_Click);
        }

        #endregion

        /// <summary>
        /// Shows the target's zoom in the combo box, so 1.5 becomes "150%"; nothing happens before
        /// FillComboBox has been called or while m_setting is true.
        /// </summary>
        protected void OnZoomChanged(object sender, EventArgs e)
        {
            if (m_target != null && m_combobox != null && !m_setting)
                m_combobox.Text = FormatZoom(m_target.Zoom);
        }

        #region Public Functions

        /// <summary>
        /// The setter acts only when the target actually changes. It unhooks the old target,
        /// enables every level and step command if and only if the new target is non-null, shows
        /// the new zoom, and then hooks ZoomChanged, so each target is subscribed at most once.
        /// </summary>
        public IZoomable ZoomTarget
        {
            get { return m_target; }
            set
            {
                if (m_target != value)
                {
                    if (m_target != null)
                        m_target.ZoomChanged -= new EventHandler(OnZoomChanged);
                    m_target = value;
                    bool enabled = (m_target != null);
                    foreach (KeyValuePair<string, float> z in m_ZoomToCommands)
                        CommandAgent.Main[z.Key].Enabled = enabled;
                    foreach (KeyValuePair<string, float> z in m_ZoomInCommands)
                        CommandAgent.Main[z.Key].Enabled = enabled;
                    if (enabled && m_combobox != null)
                        m_combobox.Text = FormatZoom(m_target.Zoom);
                    if (m_target != null)
                        m_target.ZoomChanged += new EventHandler(OnZoomChanged);
                }
            }
        }

        /// <summary>
        /// Items are appended in m_ZoomToCommands order so that item index i stands for entry i,
        /// which OnSelectedIndexChanged relies on; the box is therefore expected to start empty.
        /// </summary>
        public void FillComboBox(ToolStripComboBox zoom)
        {
            m_combobox = zoom;
            foreach (KeyValuePair<string, float> z in m_ZoomToCommands)
                zoom.Items.Add(FormatZoom(z.Value));
            zoom.SelectedIndexChanged += new EventHandler(OnSelectedIndexChanged);
            zoom.KeyDown += toolZoomBox_KeyDown;
        }
        #region Event Handlers

        /// <summary>
        /// SelectedIndex is -1 when no list item is selected, for example while text is being
        /// typed, and that case is ignored.
        /// </summary>
        protected void OnSelectedIndexChanged(object sender, EventArgs e)
        {
            if (((ToolStripComboBox)sender).SelectedIndex >= 0)
                ZoomTo(m_ZoomToCommands[((ToolStripComboBox)sender).SelectedIndex].Value);
        }

        #endregion

        #region Private Functions

        /// <summary>
        /// The zoom is multiplied without clamping: 1.0 becomes 2.0 with ZoomIn2 and 0.5 with
        /// ZoomOut2.
        /// </summary>
        private void ZoomIn(float param)
        {
            if (m_target != null)
                m_target.Zoom *= param;
        }

        private void ZoomTo(float param)
        {
            if (m_target != null)
                m_target.Zoom = param;
        }

        private void ZoomToName(string param)
        {
            if (m_target != null)
                m_target.ZoomTo(param);
        }

        #endregion

        #endregion

        #region Event handlers

        /// <summary>
        /// The target's CurrentArea is given the typed name and passed to SaveArea. Cancelling or
        /// leaving the name empty saves nothing, and the dialog is disposed in every case.
        /// </summary>
        private void toolStripZoomSaveAs_Click(object sender, EventArgs e)
        {
            if (m_target != null)
            {
                ZoomSaveAs zs = new ZoomSaveAs();
                if (zs.ShowDialog() == DialogResult.OK && !string.IsNullOrEmpty(zs.NameBox.Text))
                {
                    ZoomArea z = m_target.CurrentArea;
                    z.Name = zs.NameBox.Text;
                    m_target.SaveArea(z);
                }
                zs.Dispose();
            }
        }

        /// <summary>
        /// The dialog receives the target's names, and on OK, SortAndDelete receives the names list
        /// as the dialog left it; on cancel the areas stay unchanged.
        /// </summary>
        private void toolStripZoomOrganize_Click(object sender, EventArgs e)
        {
            if (m_target != null)
            {
                ZoomOrganize zo = new ZoomOrganize();
                zo.names = m_target.NamedAreas.Names;
                if (zo.ShowDialog() == DialogResult.OK)
                    m_target.NamedAreas.SortAndDelete(zo.names);
                zo.Dispose();
            }
        }

        private void toolStripZoomHome_Click(object sender, EventArgs e)
        {
            if (m_target != null)
                m_target.ZoomTo("Home");
        }

        /// <summary>
        /// Only Return is handled here, and the drop-down is closed first so the result is visible
        /// behind it.
        /// </summary>
        private void toolZoomCustom_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                ZoomButton.HideDropDown();
                string text = ZoomCustom.Text.Trim();
                if (text.Length > 0)
                {
                    // Cut off any trailing chars
                    for (int i = 0; i < text.Length; i++)
                    {
                        if (!char.IsDigit(text[i]))
                        {
                            text = text.Substring(0, i);
                            break;
                        }
                    }
                    float value;
                    // Only the leading digits remain at this point: "150%" becomes "150", "12.5"
                    // becomes "12", and "abc" becomes "", which ParseZoom rejects.
                    if (ParseZoom(text, out value))
                    {
                        if (m_target != null)
                        {
                            m_setting = true;
                            // Clamping example: "1000" parses as 10 and is set to 4; "5" parses as
                            // 0.05 and is set to 0.1.
                            m_target.Zoom = Math.Min(m_maxvalue, Math.Max(m_minvalue, value));
                            m_setting = false;
                            // typed in the drop-down's text box, not the combo box: the combo box takes the new zoom too
                            OnZoomChanged(this, EventArgs.Empty);
                        }
                    }
                }
                // Marking the key as handled stops Return from reaching the text box or the tool
                // strip as well.
                e.SuppressKeyPress = true;
                e.Handled = true;
            }
        }

        private void toolZoomCustom_KeyUp(object sender, KeyEventArgs e)
        {
            // Mono closes the drop-down on Return itself and hands the text box only the KeyUp.
            if (Type.GetType("Mono.Runtime") != null)
                toolZoomCustom_KeyDown(sender, e);
        }

        /// <summary>
        /// Uses the same leading-digit parse and clamp as the custom box. The combo box is not
        /// refreshed afterwards, so it keeps the user's text rather than the clamped value.
        /// </summary>
        private void toolZoomBox_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                string text = (sender as ToolStripComboBox).Text.Trim();
                if (text.Length > 0)
                {
                    for (int i = 0; i < text.Length; i++)
                    {
                        if (!char.IsDigit(text[i]))
                        {
                            text = text.Substring(0, i);
                            break;
                        }
                    }
                    float value;
                    if (ParseZoom(text, out value))
                    {
                        if (m_target != null)
                        {
                            m_setting = true;
                            m_target.Zoom = Math.Min(m_maxvalue, Math.Max(m_minvalue, value));
                            m_setting = false;
                        }
                    }
                }
                e.SuppressKeyPress = true;
                e.Handled = true;
            }
        }
        /// <summary>
        /// Halves the zoom without clamping, so 1.0 becomes 0.5.
        /// </summary>
        private void toolZoomMenu_ButtonClick(object sender, EventArgs e)
        {
            if (m_target != null)
                m_target.Zoom /= 2;
        }

        /// <summary>
        /// ZoomNamed is disabled when the target has no NamedAreas object or no areas; otherwise it
        /// gets one item per area. Each item's handler calls ZoomToName with that area's name.
        /// </summary>
        private void toolZoomMenu_DropDownOpening(object sender, EventArgs e)
        {
            if (m_target != null)
            {
                ZoomCustom.Text = FormatZoom(m_target.Zoom);
                if (ZoomNamed != null)
                {
                    ZoomNamed.DropDownItems.Clear();
                    if (m_NamedZoomHandler != null)
                        m_NamedZoomHandler.Clear();
                    else
                        m_NamedZoomHandler = new List<ZoomHandler<string>>();
                    if (m_target.NamedAreas == null)
                        ZoomNamed.Enabled = false;
                    else
                    {
                        ZoomArea[] areas = m_target.NamedAreas.Areas;
                        if (areas == null || areas.Length == 0)
                            ZoomNamed.Enabled = false;
                        else
                        {
                            ZoomNamed.Enabled = true;
                            ZoomHandler<string>.ZoomDelegate function = ZoomToName;
                            foreach (ZoomArea z in areas)
                            {
                                ToolStripMenuItem mi = new ToolStripMenuItem(z.Name);
                                ZoomHandler<string> zoomhandler = new ZoomHandler<string>(function, z.Name);
                                m_NamedZoomHandler.Add(zoomhandler);
                                mi.Click += zoomhandler.Handler();
                                ZoomNamed.DropDownItems.Add(mi);
                            }
                        }
                    }
                }

            }
        }

        /// <summary>
        /// Items 1 and 2 among the fixed three are shown only when areas exist; with two areas, the
        /// drop-down ends up with five items.
        /// </summary>
        private void toolZoomNamed_DropDownOpening(object sender, EventArgs e)
        {
            if (m_target != null)
            {
                if (m_target.NamedAreas != null)
                {
                    while (m_ZoomGoToButton.DropDownItems.Count > 3)
                        m_ZoomGoToButton.DropDownItems.RemoveAt(3);
                    if (m_NamedZoomHandler != null)
                        m_NamedZoomHandler.Clear();
                    else
                        m_NamedZoomHandler = new List<ZoomHandler<string>>();
                    m_ZoomGoToButton.DropDownItems[1].Visible = m_target.NamedAreas.Areas.Length != 0;
                    m_ZoomGoToButton.DropDownItems[2].Visible = m_target.NamedAreas.Areas.Length != 0;
                    ZoomArea[] areas = m_target.NamedAreas.Areas;
                    if (areas != null && areas.Length != 0)
                    {
                        ZoomHandler<string>.ZoomDelegate function = ZoomToName;
                        foreach (ZoomArea z in areas)
                        {
                            ToolStripMenuItem mi = new ToolStripMenuItem(z.Name);
                            ZoomHandler<string> zoomhandler = new ZoomHandler<string>(function, z.Name);
                            m_NamedZoomHandler.Add(zoomhandler);
                            mi.Click += zoomhandler.Handler();
                            m_ZoomGoToButton.DropDownItems.Add(mi);
                        }
                    }
                }
            }
        }

        #endregion

        /// <summary>
        /// Maps each command name to an absolute zoom factor; the order also sets the combo box
        /// item order.
        /// </summary>
        static protected KeyValuePair<string, float>[] m_ZoomToCommands = new KeyValuePair<string, float>[]
        {
            new KeyValuePair<string, float>("Zoom1", 0.01F),
            new KeyValuePair<string, float>("Zoom10", 0.1F),
            new KeyValuePair<string, float>("Zoom25", 0.25F),
            new KeyValuePair<string, float>("Zoom50", 0.5F),
            new KeyValuePair<string, float>("Zoom75", 0.75F),
            new KeyValuePair<string, float>("Zoom100", 1F),
            new KeyValuePair<string, float>("Zoom150", 1.5F),
            new KeyValuePair<string, float>("Zoom200", 2F),
            new KeyValuePair<string, float>("Zoom300", 3F),
            new KeyValuePair<string, float>("Zoom400", 4F),
        };
        /// <summary>
        /// Maps each command name to a factor that multiplies the current zoom.
        /// </summary>
        static protected KeyValuePair<string, float>[] m_ZoomInCommands = new KeyValuePair<string, float>[]
        {
            new KeyValuePair<string, float>("ZoomIn2", 2F),
            new KeyValuePair<string, float>("ZoomOut2", 0.5F),
        };

        /// <summary>
        /// Binds a delegate and its argument into an EventHandler. Any exception from the call is
        /// passed to ErrorHandler.ReportError instead of escaping from the UI event.
        /// </summary>
        public class ZoomHandler<T>
        {
            public ZoomHandler(ZoomDelegate function, T param)
            {
                m_function = function;
                m_param = param;
            }
            public delegate void ZoomDelegate(T param);
            /// <summary>
            /// Each call returns a new delegate that is bound to this instance's Click.
            /// </summary>
            public EventHandler Handler()
            {
                return new EventHandler(Click);
            }
            public void Click(object sender, EventArgs e)
            {
                try
                {
                    m_function(m_param);
                }
                catch (Exception ee){
                    ErrorHandler.ReportError(ee);
                }
            }
            protected ZoomDelegate m_function;
            protected T m_param;
        }

        /// <summary>
        /// Reads a percentage with float.TryParse in the current culture and divides by 100, so
        /// "150" gives 1.5; a "%" sign would make it fail, which is why callers strip to digits
        /// first.
        /// </summary>
        public virtual bool ParseZoom(string text, out float zoom)
        {
            if (float.TryParse(text, out zoom))
            {
                zoom = zoom / 100F;
                return true;
            }
            else
                return false;
        }

        /// <summary>
        /// The "0%" format multiplies by 100, rounds to a whole number and adds the culture's
        /// percent symbol, so 0.333 gives "33%".
        /// </summary>
        public virtual string FormatZoom(float zoom)
        {
            return zoom.ToString("0%");
        }
    }

}
