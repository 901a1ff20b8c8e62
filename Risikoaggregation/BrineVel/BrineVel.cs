/*
 * Copies numeric properties of an Illustration to and from named text box elements by reflection.
 * ParameterLayout keeps an ordered list of DistributionParameter entries, each tying a display
 * name to a public property of the illustration type. LoadWithData writes every value, multiplied
 * by its Faktor, into the text box whose Name equals the parameter's Name. SaveData parses those
 * boxes back and divides by Faktor before setting the property, so the element collection must
 * hold a text box for each parameter name.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Evdavik.Distribution;
using Telerik.WinControls;
using Telerik.WinControls.Layouts;
using Telerik.WinControls.UI;

namespace BrineVel
{
    public class ParameterLayout
    {
        readonly Type IllustrationType;
        public readonly List<DistributionParameter> Parameter = new List<DistributionParameter>();
        public readonly BindingContext ctx = new BindingContext();

        public ParameterLayout(Type illustrationType)
        {
            IllustrationType = illustrationType;
        }

        /// <summary>
        /// The single name is used both as the parameter Name and as the property looked up on the
        /// illustration type.
        /// </summary>
        public DistributionParameter Add(string parameter)
        {
            DistributionParameter p = new DistributionParameter(parameter, IllustrationType, parameter);
            Parameter.Add(p);
            return p;
        }

        public DistributionParameter Add(string parameter, string membername, string format = null)
        {
            DistributionParameter p = new DistributionParameter(parameter, IllustrationType, membername);
            p.Numberformat = format;
            Parameter.Add(p);
            return p;
        }

        public void LoadWithData(Illustration ill, RadElementCollection rec)
        {
            foreach (DistributionParameter p in this.Parameter)
            {
                // The cast requires the property to hold a double; Faktor scales it for display,
                // so a stored 0.05 with Faktor 100 shows as 5.
                double val = (double)p.GetValue(ill);
                if (p.Faktor != null)
				{
                    val *= p.Faktor.Value;
                }

                ((RadTextBoxControlElement)rec.First(x => x.Name == p.Name)).Text = val.ToString(NumberFormatInfo.CurrentInfo);
            }
        }

        public void SaveData(Illustration ill, RadElementCollection rec)
        {
            foreach (DistributionParameter p in this.Parameter)
            {
                // Text that fails to parse under the current culture leaves the property
                // unchanged; group separators and exponents such as 1e3 are accepted.
                if (double.TryParse(((RadTextBoxControlElement)rec.First(x => x.Name == p.Name)).Text, System.Globalization.NumberStyles.Number | System.Globalization.NumberStyles.AllowExponent, NumberFormatInfo.CurrentInfo, out double val))
                {
                    if (p.Faktor != null)
					{
                        // Undoes the display scaling of LoadWithData, so 5 with Faktor 100 is
                        // stored as 0.05.
                        val /= p.Faktor.Value;
					}
                    p.SetValue(ill, val);
                }

            }
        }
    }

    public class DistributionParameter
    {
        string m_label = null;
        public string Label 
        {
            // Falls back to Name whenever no label was set or it was set to null.
            get => m_label ?? Name;
            set => m_label = value;
        }

        public double? Faktor { get; set; }

        public string Name { get; }

        public string Numberformat { get; set; }

		public DistributionParameter(string name)
        {
            Name = name;
        }

        public DistributionParameter(string name, Type t, string component)
        {
            this.Name = name;
            this.IllustrationProperty = t.GetProperty(component);
        }


        public PropertyInfo IllustrationProperty { get; }

        public object GetValue(Illustration ill)
        {
            return IllustrationProperty.GetValue(ill);
        }

        public void SetValue(Illustration ill, object value)
        {
            IllustrationProperty.SetValue(ill, value);
        }
    }
}
