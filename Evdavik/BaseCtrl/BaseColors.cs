/*
 * Holds the application's color palette as static properties over static fields, so every control
 * reads the same colors. Every property setter, and set_Item, stores the value and then raises the
 * one static PropertyChanged event with the name that changed. Named extra colors live in a
 * separate collection reached through get_Item and set_Item. ApplyDefaultColors copies palette
 * values into the button colors and into BaseControl's FromColor and ToColor. It must be called
 * again after the palette changes, because nothing here recomputes those copies on its own.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Evdavik.GlobalRes;

namespace Evdavik.BaseCtrl
{
    /// <summary>GUIs colors must be stored here using this class. this class helps to keep visual settings consistant</summary>
    public class BaseColors
    {
        /// <summary>
        /// Static field initializers run before this body. Nothing can subscribe before the type is
        /// initialized, so the PropertyChanged raised by these two setters reaches no handler.
        /// Buttons keep these fixed values until ApplyDefaultColors derives them from the palette.
        /// </summary>
        static BaseColors()
        {
            ButtonForegroundColor = System.Drawing.Color.Black;
            ButtonBackgroundColor = System.Drawing.Color.White;
        }

        ///<summary>standard background color</summary>
        [ExternalSwitch("Hintergrund", Category = "Application;Farben")]
        public static System.Drawing.Color Background
        {
            get
            {
                return m_background;
            }
            set
            {
                m_background = value;
                // The event fires after the field is written, so a handler that reads Background
                // gets the new color. Assigning the same color again still raises the event.
                OnPropertyChanged("Background");
            }
        }

        ///<summary>standard background color for important controls</summary>
        [ExternalSwitch("Kontrast-Hintergrund", Category = "Application;Farben")]
        public static System.Drawing.Color ContrastBackground
        {
            get
            {
                return m_contrastbackground;
            }
            set
            {
                m_contrastbackground = value;
                OnPropertyChanged("ContrastBackground");
            }
        }
        ///<summary>standard foreground color</summary>
        [ExternalSwitch("Vordergrund", Category = "Application;Farben")]
        public static System.Drawing.Color Foreground
        {
            get
            {
                return m_foreground;
            }
            set
            {
                m_foreground = value;
                OnPropertyChanged("Foreground");
            }
        }

        /// <summary>gets a color by name, so a color can be save and load by in a database</summary>
        public static System.Drawing.Color get_Item(string name)
        {
            // The lookup goes to the shared NameColorCollection, and what an unknown name yields
            // depends on that collection's indexer.
            return m_colors[name];
        }

        /// <summary>sets a color by name, so a color can be save and load by in a database</summary>
        public static void set_Item(string name, System.Drawing.Color value)
        {
            m_colors[name] = value;
            // The event carries the caller's name as given. A subscriber cannot tell
            // set_Item("Background", c) from a change to the Background property, although only
            // the collection entry changed.
            OnPropertyChanged(name);
        }



        ///<summary>Standard background: lighter color</summary>
        [ExternalSwitch("Heller Hintergrund", Category = "Application;Farben")]
        public static System.Drawing.Color LighterBackground {
            get
            {
                return m_lighterbackground;
            }
            set
            {
                // BaseControl.FromColor is a copy of this value and is refreshed only when
                // ApplyDefaultColors runs.
                m_lighterbackground = value;
                OnPropertyChanged("LighterBackground");
            }
        }

        ///<summary>Standard background: Contrast, lighter color</summary>
        [ExternalSwitch("Heller Kontrast-Hintergrund", Category = "Application;Farben")]
        public static System.Drawing.Color LighterContrastBackground
        {
            get
            {
                return m_lightercontrastbackground;
            }
            set
            {
                // ButtonBackgroundColor is derived from this value only inside ApplyDefaultColors.
                m_lightercontrastbackground = value;
                OnPropertyChanged("LighterContrastBackground");
            }
        }
        ///<summary>Standard foreground: lighter color</summary>
        [ExternalSwitch("Heller Fordergrund", Category = "Application;Farben")]
        public static System.Drawing.Color LighterForeground
        {
            get
            {
                return m_lighterforeground;
            }
            set
            {
                m_lighterforeground = value;
                OnPropertyChanged("LighterForeground");
            }
        }

        ///<summary>Standard background: lightest color</summary>
        [ExternalSwitch("Hellster Hintergrund", Category = "Application;Farben")]
        public static System.Drawing.Color LightestBackground
        {
            get
            {
                return m_lightestbackground;
            }
            set
            {
                // BaseControl.ToColor takes this value only when ApplyDefaultColors runs.
                m_lightestbackground = value;
                OnPropertyChanged("LightestBackground");
            }
        }

        ///<summary>Standard background: Contrast, lightest color</summary>
        [ExternalSwitch("Hellster Kontrast-Hintergrund", Category = "Application;Farben")]
        public static System.Drawing.Color LightestContrastBackground
        {
            get
            {
                return m_lightestcontrastbackground;
            }
            set
            {
                m_lightestcontrastbackground = value;
                OnPropertyChanged("LightestContrastBackground");
            }
        }
        ///<summary>Standard foreground: lightest color</summary>
        [ExternalSwitch("Hellster Fordergrund", Category = "Application;Farben")]
        public static System.Drawing.Color LightestForeground
        {
            get
            {
                return m_lightestforeground;
            }
            set
            {
                m_lightestforeground = value;
                OnPropertyChanged("LightestForeground");
            }
        }
        ///<summary>standard background: darker color</summary>
        [ExternalSwitch("Dunkler Hintergrund", Category = "Application;Farben")]
        public static System.Drawing.Color DarkBackground
        {
            get
            {
                return m_darkbackground;
            }
            set
            {
                // ButtonForegroundColor is derived from this value only inside ApplyDefaultColors.
                m_darkbackground = value;
                OnPropertyChanged("DarkBackground");
            }
        }

        ///<summary>standard background: Contrast, darker color</summary>
        [ExternalSwitch("Dunkler Kontrast-Hintergrund", Category = "Application;Farben")]
        public static System.Drawing.Color DarkContrastBackground
        {
            get
            {
                return m_darkcontrastbackground;
            }
            set
            {
                m_darkcontrastbackground = value;
                OnPropertyChanged("DarkContrastBackground");
            }
        }

        ///<summary>standard foreground: darker color</summary>
        [ExternalSwitch("Dunkler Vordergrund", Category = "Application;Farben")]
        public static System.Drawing.Color DarkForeground
        {
            get
            {
                return m_darkforeground;
            }
            set
            {
                m_darkforeground = value;
                OnPropertyChanged("DarkForeground");
            }
        }

        /// <summary>Redetermine the complete colorset with the actually background color setting</summary>
        public static void ApplyDefaultColors()
        {
            // Color is a struct, so each assignment copies the value at call time, and later
            // palette changes are not followed.
            BaseControl.FromColor = LighterBackground;
            BaseControl.ToColor = LightestBackground;
            // These two setters raise PropertyChanged for the button colors. The BaseControl
            // assignments above raise nothing through this class.
            ButtonBackgroundColor = LighterContrastBackground;
            ButtonForegroundColor = DarkBackground;
        }
        /// <summary>Applies Computedcolor on containers control</summary>
        public static void ApplyComputedColor(Control container)
        {
            // Only direct children of container are visited, not controls nested inside panels
            // within it. A null container throws NullReferenceException.
            foreach (Control c in container.Controls)
                if (c is Label && ((Label)c).BorderStyle == BorderStyle.FixedSingle)
                {
                    // Only Labels with a FixedSingle border are recolored, and other controls keep
                    // their BackColor. ComputedColor is read at call time, so call this again
                    // after changing it.
                    c.BackColor = BaseColors.ComputedColor;
                }
        }

        ///<summary>standard foreground</summary>
        [ExternalSwitch("Button Vordergrund", Category = "Application;Farben")]
        public static System.Drawing.Color ButtonForegroundColor
        {
            get
            {
                return m_buttonforeground;
            }
            set
            {
                m_buttonforeground = value;
                OnPropertyChanged("ButtonForegroundColor");
            }
        }

        ///<summary>standard background</summary>
        [ExternalSwitch("Button Hintergrund", Category = "Application;Farben")]
        public static System.Drawing.Color ButtonBackgroundColor
        {
            get
            {
                return m_buttonbackground;
            }
            set
            {
                m_buttonbackground = value;
                OnPropertyChanged("ButtonBackgroundColor");
            }
        }


        /// <summary>Background for readonly with computed inputs for VAT or similar</summary>
        public static System.Drawing.Color ComputedColor
        {
            get
            {
                // Shares m_contrastbackground with ContrastBackground, so setting either property
                // changes both. The event names only the property that was set.
                return m_contrastbackground;
            }
            set
            {
                m_contrastbackground = value;
                OnPropertyChanged("ComputedColor");
            }
        }

        /// <summary>
        /// A static event keeps every subscribed handler, and its target object, reachable until
        /// the handler is removed.
        /// </summary>
        public static event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Sender is always null because the properties are static, so handlers can tell changes
        /// apart only by PropertyName.
        /// </summary>
        protected static void OnPropertyChanged(string propertyname)
        {
            if (PropertyChanged != null)
                PropertyChanged(null, new System.ComponentModel.PropertyChangedEventArgs(propertyname));
        }

        /// <summary>
        /// The two button fields have no initializer. The static constructor sets them, and
        /// ApplyDefaultColors sets them again later.
        /// </summary>
        private static System.Drawing.Color m_buttonbackground;
        private static System.Drawing.Color m_buttonforeground;
        /// <summary>
        /// Background and DarkBackground start with the same ARGB value, as do Foreground and
        /// DarkForeground.
        /// </summary>
        private static System.Drawing.Color m_background = System.Drawing.Color.FromArgb(255, 185, 233, 22);
        /// <summary>
        /// Created once during type initialization and shared by every caller of get_Item and
        /// set_Item.
        /// </summary>
        private static NameColorCollection m_colors = new NameColorCollection();
        private static System.Drawing.Color m_contrastbackground = System.Drawing.Color.FromArgb(255, 189, 159, 125);
        private static System.Drawing.Color m_darkbackground = System.Drawing.Color.FromArgb(255, 185, 233, 22);
        private static System.Drawing.Color m_darkcontrastbackground = System.Drawing.Color.FromArgb(255, 150, 127, 99);
        private static System.Drawing.Color m_darkforeground = System.Drawing.Color.White;
        private static System.Drawing.Color m_foreground = System.Drawing.Color.White;
        private static System.Drawing.Color m_lighterbackground = System.Drawing.Color.FromArgb(255, 205, 245, 235);
        /// <summary>
        /// LighterContrastBackground and LightestContrastBackground start with the same value.
        /// </summary>
        private static System.Drawing.Color m_lightercontrastbackground = System.Drawing.Color.FromArgb(255, 227, 204, 150);
        private static System.Drawing.Color m_lighterforeground = System.Drawing.Color.Black;
        private static System.Drawing.Color m_lightestbackground = System.Drawing.Color.FromArgb(255, 233, 251, 246);
        private static System.Drawing.Color m_lightestcontrastbackground = System.Drawing.Color.FromArgb(255, 227, 204, 150);
        private static System.Drawing.Color m_lightestforeground = System.Drawing.Color.Black;
    }
}
