using System.Text.RegularExpressions;
using Evdavik.Distribution;
using Telerik.WinControls;
using Telerik.WinControls.UI;

namespace BrineVel
{
    /// <summary>
    /// Drop-down of a Cabinet: the editor area shows the picked distribution's formula, the popup
    /// one box per parameter of the layout in Parameter.
    /// </summary>
    public class CabinetDropDownElement : PopupEditorBaseElement
    {
        private object m_value;

        public event ValueChangingEventHandler CabinetValueChanging;

        public CabinetEditorContentElement EditorContentElement { get; private set; }

        public CabinetPopupContentElement PopupContentElement { get; private set; }

        /// <summary>
        /// Set when the last value change was cancelled by a CabinetValueChanging handler.
        /// </summary>
        public bool CancelValueChanging { get; private set; }

        public ParameterLayout Parameter
        {
            get => PopupContentElement?.LayoutParameter;
            set => PopupContentElement.LayoutParameter = value;
        }

        public override RadElement PopupContent
        {
            get => PopupContentElement;
            set { }
        }

        protected override void CreateChildElements()
        {
            base.CreateChildElements();
            MinPopupWidth = 180;
            MinPopupHeight = 60;
            EditorContentElement = new CabinetEditorContentElement(this);
            PopupContentElement = new CabinetPopupContentElement(this);
            Children.Add(EditorContentElement);
        }

        public object Value
        {
            get => m_value;
            set
            {
                var e = new ValueChangingEventArgs(value, m_value);
                CabinetValueChanging?.Invoke(this, e);
                CancelValueChanging = e.Cancel;
                if (e.Cancel)
                    return;
                m_value = value;
                EditorContentElement.Text = value is Cabinet c ? Regex.Replace(c.PickedIllustration.HtmlFormula(), "<[^>]*>", "") : value?.ToString();
            }
        }
    }

    /// <summary>
    /// The Cabinet drop-down as the grid's editor element.
    /// </summary>
    public class CabinetEditorElement : CabinetDropDownElement
    {
    }
}
