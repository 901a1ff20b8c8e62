/*
 * Base editor control for distribution parameters. It subscribes to resource culture changes for
 * its whole lifetime and binds a parameter object through a formatted binder.
 */
using System.Windows.Forms;
using teldarel.common;
using Evdavik.DynXML;
using Evdavik.GlobalRes;

namespace Evdavik.Distribution
{
    public class EditControl : UserControl, IDistributionControl
    {
        /// <summary>
        /// This field is never assigned here, so subclasses must set it before SetParameter is
        /// called.
        /// </summary>
        protected FormattedBinder m_binder;

        public EditControl()
        {
            Resources.ResourceCultureChanged += OnCultureChanged;
            // Unsubscribing on disposal stops the static event from keeping disposed controls
            // alive.
            Disposed += delegate { Resources.ResourceCultureChanged -= OnCultureChanged; };
        }

        protected virtual void OnCultureChanged()
        {
            
        }

        #region IDistributionControl Members

        public virtual void SetParameter(Illustration value, NumberFormatCluster nfc)
        {
            // Formats are applied before the data source is set, so the first binding already uses
            // them.
            m_binder.SetFormats(nfc);
            m_binder.DataSource = value;
        }

        #endregion
    }
}
