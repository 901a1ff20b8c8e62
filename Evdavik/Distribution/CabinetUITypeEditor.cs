/*
 * Edits a Cabinet in place through a drop-down. EditValue asks the provider for an editor service
 * and, if one is offered, for number formats. It builds a CabinetPicker around the cabinet and
 * hands it to the service. The picker lists every registered factory by name, and choosing one
 * writes that name to the cabinet's Picked. ShowPicked then rebuilds the editor panel with that
 * factory's control, bound to the illustration the cabinet returns for the name. A PropertyChanged
 * subscription on that illustration redraws the preview. The subscription is moved on each switch
 * and removed on dispose.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using System.Windows.Forms.Design;
using teldarel.common;

namespace Evdavik.Distribution
{
    /// <summary>
    /// Drop-down für einen Cabinet: links die registrierten Verteilungen, rechts das Eingabefeld
    /// der gewählten, darunter ihre Vorschau. Der Cabinet wird an Ort und Stelle geändert.
    /// </summary>
    public class CabinetUITypeEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.DropDown;
        }

        /// <summary>
        /// Die Zahlenformate holt er beim Dienstanbieter, sofern dieser welche hat.
        /// </summary>
        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            Cabinet cabinet = value as Cabinet;
            IWindowsFormsEditorService service = provider == null ? null :
                provider.GetService(typeof(IWindowsFormsEditorService)) as IWindowsFormsEditorService;
            // If the value is not a Cabinet or no editor service is available, the value comes
            // back unchanged and nothing is shown.
            if (cabinet == null || service == null) return value;
            // May be null. It is passed on as is to the editor control's SetParameter.
            NumberFormatCluster nfc = provider.GetService(typeof(NumberFormatCluster)) as NumberFormatCluster;
            // The picker is disposed once the drop-down has closed, which also detaches its
            // handler from the illustration.
            using (CabinetPicker picker = new CabinetPicker(cabinet, nfc))
            {
                service.DropDownControl(picker);
            }
            // The same instance is returned, because all edits were made directly on it.
            return cabinet;
        }
    }

    internal class CabinetPicker : UserControl
    {
        private Cabinet m_cabinet;
        private NumberFormatCluster m_nfc;
        private Illustration m_illustration;
        internal ListBox List;
        internal Panel Editor;
        internal Chart Preview;

        public CabinetPicker(Cabinet cabinet, NumberFormatCluster nfc)
        {
            m_cabinet = cabinet;
            m_nfc = nfc;
            List = new ListBox() { Location = new Point(0, 0), Size = new Size(110, 130), IntegralHeight = false };
            Editor = new Panel() { Location = new Point(114, 0), AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink };
            // The Y of 70 is only a start value. ShowPicked moves the chart below the editor
            // panel.
            Preview = new Chart() { Location = new Point(114, 70), Size = new Size(220, 60) };
            Preview.ChartAreas.Add(new ChartArea());
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            Controls.Add(List);
            Controls.Add(Editor);
            Controls.Add(Preview);
            foreach (DistributionFactory f in Distributions.Registered)
            {
                List.Items.Add(f.Name);
                // The match ignores case. If no name matches Picked, nothing is selected.
                // Selecting here runs before the handler is attached, so it neither writes Picked
                // nor rebuilds the editor.
                if (string.Compare(f.Name, cabinet.Picked, true) == 0) List.SelectedIndex = List.Items.Count - 1;
            }
            ShowPicked();
            List.SelectedIndexChanged += List_SelectedIndexChanged;
        }

        void List_SelectedIndexChanged(object sender, EventArgs e)
        {
            // SelectedItem is null when the selection is cleared. Then Picked is left alone.
            if (List.SelectedItem == null) return;
            // Commits text still pending in the current editor to the old illustration before its
            // control is disposed.
            ValidateChildren();
            // Must be set before ShowPicked, which reads PickedFactory.
            m_cabinet.Picked = (string)List.SelectedItem;
            ShowPicked();
        }

        /// <summary>
        /// Lädt das Eingabefeld der gewählten Verteilung mit deren Illustration im Cabinet.
        /// </summary>
        private void ShowPicked()
        {
            // Stops the previous illustration from redrawing this preview.
            if (m_illustration != null) m_illustration.PropertyChanged -= illustration_PropertyChanged;
            foreach (Control c in Editor.Controls) c.Dispose();
            Editor.Controls.Clear();
            DistributionFactory factory = m_cabinet.PickedFactory;
            // With no matching factory the panel stays empty, and m_illustration remains the old,
            // already detached object.
            if (factory == null) return;
            m_illustration = m_cabinet.GetIllustration(factory.Name, true);
            IDistributionControl ctrl = factory.CreateControl();
            // Factories that keep the base CreateControl return null and get only a preview, no
            // input fields.
            if (ctrl != null)
            {
                ctrl.SetParameter(m_illustration, m_nfc);
                Editor.Controls.Add((Control)ctrl);
            }
            // The editor panel sizes itself to its control, so the preview follows it with a 4 px
            // gap.
            Preview.Top = Editor.Bottom + 4;
            m_illustration.PropertyChanged += illustration_PropertyChanged;
            ShowPreview();
        }

        void illustration_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            ShowPreview();
        }

        private void ShowPreview()
        {
            Preview.Series.Clear();
            try
            {
                Series s = m_cabinet.PickedFactory.SchemeChart(m_illustration);
                if (s != null) Preview.Series.Add(s);
            }
            catch (InvalidOperationException)
            {
                // Unvollständige Parameter (z.B. ein geleertes Feld) haben keine Vorschau.
            }
            // Redraws even when no series was added, so an old preview does not linger.
            Preview.Invalidate();
        }

        protected override void Dispose(bool disposing)
        {
            // Without this, the illustration would keep a reference to the disposed picker and
            // call into it.
            if (disposing && m_illustration != null) m_illustration.PropertyChanged -= illustration_PropertyChanged;
            base.Dispose(disposing);
        }
    }
}
