/*
 * Tests the program one job at a time through its main window, mostly by way of a Fenster that
 * opens Form1 and closes it again. The jobs are starting through the real entry point,
 * balance-sheet inputs, editing grid lines, simulating, copying results, enlarging the chart,
 * saving and reopening, and handling projects. The tests share Program.CurrentDocument,
 * Application.OpenForms, the clipboard and temp files, so they depend on the assembly-wide setting
 * that turns off parallel test runs. Zelle reads the shown result table, and Rufe reaches handlers
 * that the form does not expose.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using BrineVel;
using Evdavik.Distribution;
using Risikoaggregation.Data;
using Risikoaggregation.Properties;
using Telerik.WinControls.UI;
using Xunit;
using MSChart = System.Windows.Forms.DataVisualization.Charting.Chart;

namespace Risikoaggregation.Tests
{
    /// <summary>
    /// One test a job of the program, through its main window.
    /// </summary>
    public class JobTests
    {
        /// <summary>
        /// Takes the TableLayoutPanel that is the first child of the ResultControl and reads the
        /// text of the control at the given column and row. If that position holds no control, the
        /// .Text call throws.
        /// </summary>
        private static string Zelle(ResultControl result, int spalte, int zeile)
        {
            return ((TableLayoutPanel)result.Controls[0]).GetControlFromPosition(spalte, zeile).Text;
        }

        /// <summary>
        /// Looks the method up by name, public or not, on the runtime type and its bases, then
        /// invokes it with args. A private method of a base class is not found this way, and
        /// overloads with the same name make GetMethod throw.
        /// </summary>
        private static void Rufe(object o, string methode, params object[] args)
        {
            o.GetType().GetMethod(methode, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).Invoke(o, args);
        }

        [Fact]
        public void R1_StartRegistersTheFactoriesSetsTheCultureAndOpensTheGivenFile()
        {
            Fenster.Einrichten();
            // Einrichten has already registered one set of factories. Keeping them here lets the
            // test show afterwards that Main registered new instances for every key.
            var vorher = Fenster.Schluessel.Select(Distributions.GetSafe).ToList();
            string datei = Path.Combine(Path.GetTempPath(), "r1-start.xml");
            // Writes a new package whose first project is named "Start" to a temp file, so the
            // test can check that Main opens the file given as its argument.
            var pp = (ProjectPackage)new ProjectPackageStreamer().DoFileNew();
            pp.Projekt(0).Name = "Start";
            using (var s = File.Create(datei))
                new ProjectPackageStreamer().DoFileWrite(pp, s, datei);

            string titel = null, kultur = null;
            EventHandler idle = null;
            // Main blocks in the message loop. This Idle handler waits until a Form1 is open,
            // unhooks itself so it runs only once, records the title and UI culture, clears the
            // unsaved flag and closes the form so Main can return.
            idle = (s, e) =>
            {
                Form1 f = Application.OpenForms.OfType<Form1>().FirstOrDefault();
                // Idle can fire before the main window exists; returning here waits for a later
                // Idle.
                if (f == null) return;
                Application.Idle -= idle;
                titel = f.Text;
                kultur = CultureInfo.CurrentUICulture.Name;
                f.current.IsUnsaved = false;
                f.Close();
            };
            Application.Idle += idle;
            // Main changes the thread cultures (the UI culture is expected to become en-US).
            // Saving them and restoring them in finally keeps that change out of later tests.
            CultureInfo ui = Thread.CurrentThread.CurrentUICulture, cc = Thread.CurrentThread.CurrentCulture;
            try
            {
                // The argument array holds the one file path. The call returns once the Idle
                // handler has closed the form.
                typeof(Form1).Assembly.EntryPoint.Invoke(null, new object[] { new[] { datei } });
            }
            finally
            {
                Thread.CurrentThread.CurrentUICulture = ui;
                Thread.CurrentThread.CurrentCulture = cc;
            }

            // Every key must now map to a factory that was not in the earlier snapshot, which
            // shows that Main registered its own instances.
            Assert.All(Fenster.Schluessel, k => Assert.DoesNotContain(Distributions.GetSafe(k), vorher));
            // After Main, the translation table maps a key to its en-US resource text instead of
            // the key itself.
            Assert.Equal(Resources.ResourceManager.GetString("distBinNormal", new CultureInfo("en-US")), Program.TranslateDistribution["normalbinomial"]);
            Assert.Equal("en-US", kultur);
            Assert.Equal("Risikoaggregation - r1-start.xml", titel);
            Assert.Equal("Start", Program.CurrentDocument.Projekt(0).Name);
        }

        [Fact]
        public void R2_BalanceSheetInputsLandInThePackage()
        {
            using (var w = new Fenster())
            {
                // Searches the input panel recursively by control name; each box is expected to
                // exist, so index 0 is used.
                Control[] box(string name) => w.Form.input.Controls.Find(name, true);
                box("boxEigenkapital")[0].Text = "1000";
                box("boxBilanzsumme")[0].Text = "5000";
                box("boxCEShare")[0].Text = "60";
                box("boxSteuersatz")[0].Text = "30";

                // The text written into the boxes reaches the package at once. The two percentage
                // boxes are stored as fractions: 60 becomes 0.6 and 30 becomes 0.3, compared to
                // ten decimals.
                Assert.Equal(1000, w.Paket.eigenkapital);
                Assert.Equal(5000, w.Paket.bilanzsumme);
                Assert.Equal(0.6, w.Paket.CEShare, 10);
                Assert.Equal(0.3, w.Paket.steuersatz, 10);
                Assert.True(w.Form.current.IsUnsaved);
            }
        }

        [Fact]
        public void R3_LinesAreAddedMovedTypedEditedInTheCabinetCellAndRemoved()
        {
            using (var w = new Fenster())
            {
                RadGridView g = w.Form.einnahmen;
                Zahlungsinventar inv = w.Projekt.Einnahmen;
                w.Form.ZeileNeu(g);
                w.Form.ZeileNeu(g);
                inv.Zahlungen[0].Name = "A";
                inv.Zahlungen[1].Name = "B";
                // With row 0 current, a move of +1 swaps the two lines in the inventory itself, so
                // A,B becomes B,A.
                g.CurrentRow = g.Rows[0];
                w.Form.Verschieben(g, 1);
                Assert.Equal(new[] { "B", "A" }, inv.Zahlungen.Select(z => z.Name));

                g.CurrentRow = g.Rows[0];
                // Entering the key "dreieck" in the Verteilung column replaces the line's picked
                // illustration with an IllustrateDreieck.
                g.CurrentColumn = g.Columns["Verteilung"];
                Assert.True(g.BeginEdit());
                g.ActiveEditor.Value = "dreieck";
                g.EndEdit();
                Assert.IsType<IllustrateDreieck>(inv.Zahlungen[0].Distribution.PickedIllustration);

                g.CurrentColumn = g.Columns["Distribution"];
                // Clearing the flag here means the later assertion proves that the cabinet edit
                // alone marked the document unsaved.
                w.Form.current.IsUnsaved = false;
                Assert.True(g.BeginEdit());
                // The Distribution cell edits through a CabinetDropDownElement. For a triangle,
                // its popup text boxes are filled in the order Min, Mod, Max, here 1, 2 and 4.
                var element = (CabinetDropDownElement)g.ActiveEditor.EditorElement;
                var boxen = element.PopupContentElement.GridLayout.Children.OfType<RadTextBoxControlElement>().ToList();
                boxen[0].Text = "1";
                boxen[1].Text = "2";
                boxen[2].Text = "4";
                g.EndEdit();
                var d = (IllustrateDreieck)inv.Zahlungen[0].Distribution.PickedIllustration;
                Assert.Equal(new double[] { 1, 2, 4 }, new[] { d.Min, d.Mod, d.Max });
                Assert.True(w.Form.current.IsUnsaved);
                // The first visible row must render its distribution as a CabinetCellElement.
                Assert.Contains(g.TableElement.Children[0].Children, c => c is CabinetCellElement);

                // Row 0 is still current and now holds B, so deleting it leaves only A.
                w.Form.ZeileLoeschen(g);
                Assert.Equal(new[] { "A" }, inv.Zahlungen.Select(z => z.Name));

                // A box content element with an owner passes its text to the owner's Value. One
                // without an owner must accept text without throwing.
                var owner = new CabinetDropDownElement();
                new CabinetEditorBoxContentElement(owner).Text = "3";
                Assert.Equal("3", owner.Value);
                new CabinetEditorBoxContentElement().Text = "3";
            }
        }

        /// <summary>
        /// Revenue 500 and costs 300, taxed at 50 %: profit after tax 100 in every draw.
        /// </summary>
        private static void Beispiel(Fenster w)
        {
            // Equity 400 out of a balance-sheet total of 1000. Both lines are fixed, so every draw
            // gives the same result.
            w.Paket.eigenkapital = 400;
            w.Paket.bilanzsumme = 1000;
            w.Paket.steuersatz = 0.5;
            w.Projekt.Einnahmen.Add(Fenster.Fest("Umsatz", 500));
            w.Projekt.Ausgaben.Add(Fenster.Fest("Kosten", 300));
        }

        [Fact]
        public void R4_SimulateFillsResultsAndInputsAndNoSimulationClearsThem()
        {
            using (var w = new Fenster())
            {
                Beispiel(w);
                w.Form.Simulieren();
                // Column 2 of the result table shows the mean: row 1 the revenue of 500, row 5 the
                // profit after tax of 100. Both are formatted with the current culture.
                Assert.Equal(500.ToString("#,##0.00"), Zelle(w.Form.result, 2, 1));
                Assert.Equal(100.ToString("#,##0.00"), Zelle(w.Form.result, 2, 5));
                Assert.Equal(0.ToString("0.00%"), w.Form.input.boxEKResult.Text);
                Assert.NotEqual(string.Empty, w.Form.input.boxPD.Text);
                Assert.True(w.Form.chart.Visible);

                // With NoSimulation set, Simulieren empties the result cells and the PD box and
                // hides the chart, instead of simulating.
                w.Paket.NoSimulation = true;
                w.Form.Simulieren();
                Assert.Equal(string.Empty, Zelle(w.Form.result, 2, 1));
                Assert.Equal(string.Empty, w.Form.input.boxPD.Text);
                Assert.False(w.Form.chart.Visible);
            }
        }

        [Fact]
        public void R5_CopyPutsTheResultTableTabSeparatedOnTheClipboard()
        {
            using (var w = new Fenster())
            {
                Beispiel(w);
                w.Form.Simulieren();
                // The copy handler is called directly with a null sender.
                Rufe(w.Form.result, "btnCopy_Click", null, EventArgs.Empty);
                // The trailing line break is trimmed before splitting, so the expected 9 rows are
                // counted without an empty last entry. Each row has 6 tab-separated fields, and
                // row 1, field 2, matches the revenue cell Zelle reads.
                string[] zeilen = Clipboard.GetText().TrimEnd().Split(new[] { Environment.NewLine }, StringSplitOptions.None);
                Assert.Equal(9, zeilen.Length);
                Assert.Equal(6, zeilen[1].Split('\t').Length);
                Assert.Equal(500.ToString("#,##0.00"), zeilen[1].Split('\t')[2]);
            }
        }

        [Fact]
        public void R6_DoubleClickOnTheChartShowsTheProfitLargerAndCtrlCCopiesIt()
        {
            using (var w = new Fenster())
            {
                Beispiel(w);
                w.Form.Simulieren();
                // A double-click on the chart's first child opens a separate form titled with the
                // Profit resource. Single also checks that exactly one such form is open.
                Rufe(w.Form.chart.Controls[0], "OnDoubleClick", EventArgs.Empty);
                Form gross = Application.OpenForms.Cast<Form>().Single(f => f.Text == Resources.Profit);
                try
                {
                    var chart = (MSChart)gross.Controls[0];
                    Assert.Contains(chart.Series, s => s.Name == Resources.Profit && s.Points.Count == 1);
                    Clipboard.Clear();
                    // Ctrl+C on the enlarged chart puts an image on the clipboard, which was
                    // cleared beforehand.
                    Rufe(gross, "OnKeyDown", new KeyEventArgs(Keys.Control | Keys.C));
                    Assert.True(Clipboard.ContainsImage());
                }
                finally
                {
                    // Closing in finally keeps the form out of Application.OpenForms, where it
                    // would break the Single lookup in a later run of this test.
                    gross.Close();
                }
            }
        }

        [Fact]
        public void R7_APackageSavedAndOpenedAgainKeepsItsLinesAndResults()
        {
            string datei = Path.Combine(Path.GetTempPath(), "r7-paket.xml");
            using (var w = new Fenster())
            {
                Beispiel(w);
                w.Form.Simulieren();
                // The mean profit after tax is kept, to compare it once the file has been opened
                // again.
                double gewinn = w.Projekt.Sim.GewinnNachSteuern.mw;
                // A successful save returns true and clears the unsaved flag.
                Assert.True(w.Form.handler.DoFileSave(datei, null));
                Assert.False(w.Form.current.IsUnsaved);
                w.Form.handler.CmdFileNew();
                Assert.Empty(w.Projekt.Einnahmen.Zahlungen);

                // Opening restores the lines, the saved mean, the result table and the title with
                // the file name, all without a new Simulieren call, and leaves the document saved.
                w.Form.handler.DoFileOpen(datei, false, null);
                Assert.Equal("Umsatz", w.Projekt.Einnahmen.Zahlungen.Single().Name);
                Assert.Equal(300, w.Projekt.Ausgaben.Zahlungen.Single().Distribution.FixedValue);
                Assert.Equal(gewinn, w.Projekt.Sim.GewinnNachSteuern.mw);
                Assert.Equal(100.ToString("#,##0.00"), Zelle(w.Form.result, 2, 5));
                Assert.Equal("Risikoaggregation - r7-paket.xml", w.Form.Text);
                Assert.False(w.Form.current.IsUnsaved);
            }
        }

        [Fact]
        public void R8_ProjectsAreAddedWithTheLinesCopiedSwitchedAndRemovedAndNamedByYear()
        {
            using (var w = new Fenster())
            {
                w.Projekt.Einnahmen.Add(Fenster.Fest("Umsatz", 500));
                // ProjektNeu adds "Projekt 2", selects it, copies the current lines into it and
                // rebinds the revenue grid to the new project's binding list.
                w.Form.ProjektNeu();
                Assert.Equal(new[] { "Projekt 1", "Projekt 2" }, w.Paket.Projects.Select(p => p.Name));
                Assert.Equal(1, w.Form.projekte.SelectedIndex);
                Assert.Equal("Umsatz", w.Projekt.Einnahmen.Zahlungen.Single().Name);
                Assert.Same(w.Projekt.Einnahmen.AsBindingList(), w.Form.einnahmen.DataSource);

                // Turning on the time series only relabels the list entries as years. The project
                // names stay as they are, as the assertion after the deletion shows.
                w.Form.zeitreihe.Checked = true;
                Assert.Equal(new[] { "Jahr 1", "Jahr 2" }, w.Form.projekte.Items.Cast<string>());

                w.Form.projekte.SelectedIndex = 0;
                w.Form.ProjektLoeschen();
                Assert.Equal(new[] { "Projekt 2" }, w.Paket.Projects.Select(p => p.Name));
            }
        }
    }
}
