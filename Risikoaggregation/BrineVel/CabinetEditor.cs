/*
 * Grid editor that lets a Cabinet's picked distribution be edited in a drop-down element with one
 * input box per parameter. BeginEdit lays out the boxes for the picked illustration's type, loads
 * the Cabinet into the popup and starts relaying the element's value-changing events. EndEdit
 * writes the popup data back into the same Cabinet, closes the popup and stops the relay, so the
 * two calls must come in pairs. Value and Cabinet both read and write the element's Value.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Evdavik.Distribution;
using Risikoaggregation.Properties;
using Telerik.WinControls;
using Telerik.WinControls.Primitives;
using Telerik.WinControls.UI;
using Telerik.WinControls.UI.Docking;
using Telerik.WinControls.UI.Localization;
using Keys = System.Windows.Forms.Keys;

namespace BrineVel
{
    public class CabinetEditor : BaseGridEditor
    {
        int selectionStart;
        int selectionLength;

        /// <summary>
        /// Goes through the element cast to CabinetDropDownElement; if the editor element is of
        /// another type the cast gives null and the access throws.
        /// </summary>
        public override object Value
        {
            get
            {
                return (EditorElement as CabinetDropDownElement).Value;
            }
            set
            {                
                (EditorElement as CabinetDropDownElement).Value = value;
            }
        }

        public Cabinet Cabinet
        {
            get { return (Cabinet)Value; }
            set { Value = value; }
        }

        public override RadElement EditorElement
        {
            get
            {
                return base.EditorElement;
            }
        }
        
        /// <summary>
        /// The Min, Mod and Max boxes here are only a starting layout; BeginEdit replaces it with
        /// the one for the picked illustration.
        /// </summary>
        protected override RadElement CreateEditorElement()
        {
            var par = new ParameterLayout(typeof(IllustrateDreieck));
            par.Add(Resources.distMinimum, "Min");
            par.Add(Resources.distPlanwert, "Mod");
            par.Add(Resources.distMaximum, "Max");
            return new CabinetEditorElement() { Parameter = par };
        }

        public override void BeginEdit()
        {
            base.BeginEdit();
            CabinetDropDownElement element = this.EditorElement as CabinetDropDownElement;
            // The boxes follow the picked distribution, so only its own properties are edited.
            element.Parameter = Layout(Cabinet.PickedIllustration);
            element.PopupContentElement.Reset();
            element.PopupContentElement.InitializeWithData(Cabinet);
            // Added on each BeginEdit and removed in EndEdit; a second BeginEdit without EndEdit
            // would relay each change twice.
            element.CabinetValueChanging += editorElement_CabinetValueChanging;
            element.EditorContentElement.Focus();
        }

        /// <summary>
        /// One box per parameter of the illustration's type, and the occurrence probability in
        /// percent for a binomial one.
        /// </summary>
        static ParameterLayout Layout(Illustration ill)
        {
            // Exactly one of the first four branches adds the base boxes, and the binomial box is
            // added on top of it: an IllustrateUniform that also implements IBinomial gets Min,
            // Max and EintrittsWkt, three boxes, while a type matching none of the three gets the
            // single hoehe box.
            var par = new ParameterLayout(ill.GetType());
            if (ill is IllustrateDreieck)
            {
                par.Add(Resources.distMinimum, "Min");
                par.Add(Resources.distPlanwert, "Mod");
                par.Add(Resources.distMaximum, "Max");
            }
            else if (ill is IllustrateUniform)
            {
                par.Add(Resources.distMinimum, "Min");
                par.Add(Resources.distMaximum, "Max");
            }
            else if (ill is IllustrateNormal)
            {
                par.Add(Resources.distPlanwert, "ew");
                par.Add(Resources.distStreuung, "DevRelative").Faktor = 100;
            }
            else
                par.Add(Resources.distPlanwert, "hoehe");
            if (ill is Risikoaggregation.IBinomial)
                par.Add(Resources.distEintrittsWkt, "EintrittsWkt").Faktor = 100;
            return par;
        }

        public override bool EndEdit()
        {
            base.EndEdit();
            CabinetDropDownElement element = this.EditorElement as CabinetDropDownElement;
            element.PopupContentElement.SaveData(Cabinet);
                        
            if (element.IsPopupOpen)
            {
                element.ClosePopup();
            }
            element.CabinetValueChanging -= this.editorElement_CabinetValueChanging;
            // The result of base.EndEdit is ignored; this always reports success.
            return true;
        }

        public override void OnKeyDown(KeyEventArgs e)
        {
            CabinetDropDownElement element = this.EditorElement as CabinetDropDownElement;
            // Keys are dropped entirely when the element is missing or IsInValidState(true)
            // returns false.
            if (element == null || !element.IsInValidState(true))
            {
                return;
            }
            // Only Return without Control and Escape reach the base handler; Ctrl+Return and every
            // other key are not passed on. Escape is also marked handled.
            if (e.KeyCode == System.Windows.Forms.Keys.Return && e.Modifiers != System.Windows.Forms.Keys.Control)
            {
                base.OnKeyDown(e);
            }
            else if (e.KeyCode == System.Windows.Forms.Keys.Escape)
            {
                base.OnKeyDown(e);
                e.Handled = true;
            }
        }

        /// <summary>
        /// Relays the element's change through the editor's own OnValueChanging with a fresh
        /// argument object, then copies its Cancel back so a listener on the editor can veto the
        /// element's change.
        /// </summary>
        private void editorElement_CabinetValueChanging(object sender, ValueChangingEventArgs e)
        {
            ValueChangingEventArgs e2 = new ValueChangingEventArgs(e.NewValue, e.OldValue);
            this.OnValueChanging(e2);
            e.Cancel = e2.Cancel;
        }

        public virtual void OnKeyUp(KeyEventArgs e)
        {
            CabinetDropDownElement element = this.EditorElement as CabinetDropDownElement;
            if (element != null)
            { 
                element.IsInValidState(true);
            }
        }


        Dictionary<string, RadElement> editorElements = new Dictionary<string, RadElement>();
    }
}
