/*
 * Repeats the setup Program.Main does before its main window, and wraps a shown Form1 that is
 * closed and disposed when the test ends. The static constructor points XDG_CONFIG_HOME at a temp
 * folder before anything else in the class runs. Einrichten registers the distribution factories
 * and fills in the translation table and the current document only where they are missing. Paket
 * and Projekt read the live document and follow the selected project.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Evdavik.BasicApp;
using Evdavik.Distribution;
using Risikoaggregation.Data;
using Risikoaggregation.Properties;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Risikoaggregation.Tests
{
    /// <summary>
    /// What Program.Main sets up before the main window, and a main window closed after the test.
    /// </summary>
    internal sealed class Fenster : IDisposable
    {
        internal static readonly string[] Schluessel = { "fix", "dreieck", "uniform", "normal", "fixbinomial", "dreieckbinomial", "uniformbinomial", "normalbinomial" };

        public readonly Form1 Form;

        static Fenster()
        {
            // recent files and options the tests store stay out of the program's own settings file
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), "Risikoaggregation.Tests"));
        }

        internal static void Einrichten()
        {
            // The factories are registered on every call, so each test gets fresh instances.
            foreach (DistributionFactory f in new DistributionFactory[] { new Fix(), new GleichverteilungInterval(), new Normalverteilung(), new Dreiecksverteilung(),
                new Binomial(), new BinomialUniform(), new BinomialDreieck(), new BinomialNormal() })
                Distributions.Register(f);
            // A table that Main has already filled is kept. Otherwise each key translates to
            // itself.
            if (Program.TranslateDistribution == null)
                Program.TranslateDistribution = Schluessel.ToDictionary(k => k);
            // Fewer draws keep the simulations in the tests short.
            Settings.Default.loops = 2000;
            if (CurrentDocument.Instance == null)
                new CurrentDocument();
        }

        public Fenster(params string[] args)
        {
            Einrichten();
            Form = new Form1(args);
            Form.Show();
            // DoEvents processes pending messages after Show, so the window's startup work is done
            // before the test touches its controls.
            Application.DoEvents();
        }

        public ProjectPackage Paket => Program.CurrentDocument;

        public Project Projekt => Paket.Projekt(Form.projekte.SelectedIndex);

        /// <summary>
        /// A line with a fixed amount.
        /// </summary>
        internal static Zahlung Fest(string name, double betrag, bool operativ = true)
        {
            var z = new Zahlung(ZahlungsTyp.Sonstiges, name) { Operativ = operativ };
            z.Distribution.FixedValue = betrag;
            return z;
        }

        public void Dispose()
        {
            // The flag is cleared before Close, so the closing form sees no pending changes.
            Form.current.IsUnsaved = false;
            Form.Close();
            Form.Dispose();
        }
    }
}
