/*
 * Starts the application: it registers eight distribution types with the Distributions registry,
 * picks a German or English culture from the saved settings, builds a table of localized
 * distribution names, and then runs the main form with the command-line arguments. The order
 * matters, because the culture must be set before the resource strings are read and before the
 * form is created.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Threading;
using Evdavik.Distribution;
using Risikoaggregation.Data;
using System.Globalization;


namespace Risikoaggregation
{
    static class Program
    {

        /// <summary>
        /// Maps internal distribution keys to localized display names; the binomial variants use
        /// the base key with a "binomial" suffix. It stays null until Main fills it.
        /// </summary>
        public static Dictionary<string, string> TranslateDistribution;

        /// <summary>
        /// Der Haupteinstiegspunkt für die Anwendung.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            // All distributions are registered before Application.Run, so they exist when the form
            // opens.
            Distributions.Register(new Fix());
            Distributions.Register(new GleichverteilungInterval());
            Distributions.Register(new Normalverteilung());
            Distributions.Register(new Dreiecksverteilung());
            Distributions.Register(new Binomial());
            Distributions.Register(new BinomialUniform());
            Distributions.Register(new BinomialDreieck());
            Distributions.Register(new BinomialNormal());

            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            switch(Risikoaggregation.Properties.Settings.Default.Culture)
            {
                // The prefix test ignores case, so "DE" or "de-CH" both select de-DE.
                case string a when a.StartsWith("de", StringComparison.OrdinalIgnoreCase) && !a.Equals("default", StringComparison.OrdinalIgnoreCase):
                    Application.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
                    // The UI culture is set to match, so resource lookups use the same language.
                    Thread.CurrentThread.CurrentUICulture = Application.CurrentCulture;
                    break;
                case string a when a.StartsWith("en", StringComparison.OrdinalIgnoreCase):
                    Application.CurrentCulture = new System.Globalization.CultureInfo("EN-us");
                    Thread.CurrentThread.CurrentUICulture = Application.CurrentCulture;
                    break;
                // Any other value, including null, leaves the operating system's culture
                // unchanged.
                default:
                    break;
            }

            // The names are read from resources once here, after the culture switch above, so they
            // come in the chosen language; a later culture change does not update them.
            TranslateDistribution = new Dictionary<string, string>
            {
                {"fix", Risikoaggregation.Properties.Resources.distKonstant},
                {"dreieck", Risikoaggregation.Properties.Resources.distDreieck},
                {"uniform", Risikoaggregation.Properties.Resources.distGleichverteilt},
                {"normal", Risikoaggregation.Properties.Resources.distNormal},

                {"fixbinomial", Risikoaggregation.Properties.Resources.distBinomial},
                {"dreieckbinomial", Risikoaggregation.Properties.Resources.distBinDreieck},
                {"uniformbinomial", Risikoaggregation.Properties.Resources.distBinGleich},
                {"normalbinomial", Risikoaggregation.Properties.Resources.distBinNormal}
            };

            // Run blocks until this form closes.
            Application.Run(new Form1(args));
        }

        /// <summary>
        /// Main never sets this, so it stays null until something assigns it.
        /// </summary>
        public static ProjectPackage CurrentDocument { get; set;}
    }
}
