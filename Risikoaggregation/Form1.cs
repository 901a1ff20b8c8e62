/*
 * Builds the main window in code: a menu, a top panel with the project choice and balance inputs,
 * two grids for revenue and cost lines, and a bottom panel with results and chart. The
 * DocumentHandler loads and saves the ProjectPackage. When CurrentDocument raises DocumentChanged,
 * the form takes the new package and refills the project list. Selecting a project calls
 * SetProject, which binds both grids to that project's inventories and shows its stored result.
 * Simulieren builds a Bilanz from the package and settings, stores the simulation on the project
 * and refreshes the display. The row buttons edit the inventories through Inventar.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using BrineVel;
using Evdavik;
using Evdavik.Aggr.Charts;
using Evdavik.BasicApp;
using Risikoaggregation.Data;
using Risikoaggregation.Properties;
using Telerik.WinControls.UI;

namespace Risikoaggregation
{
    /// <summary>
    /// Main window: balance-sheet inputs, the chosen project's revenue and cost lines, the
    /// simulation's results and chart. Files go through EvdavikBasicApp's DocumentHandler.
    /// </summary>
    public class Form1 : Form, IMainWindow
    {
        /// <summary>
        /// Reuses the existing CurrentDocument instance when there is one, so the handler and this
        /// form watch the same document.
        /// </summary>
        internal readonly CurrentDocument current = CurrentDocument.Instance ?? new CurrentDocument();
        internal readonly DocumentHandler handler;
        internal readonly InputControl input = new InputControl { Dock = DockStyle.Left };
        internal readonly ResultControl result = new ResultControl { Dock = DockStyle.Left };
        internal readonly ChartControl chart = new ChartControl { Dock = DockStyle.Fill };
        internal readonly ComboBox projekte = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 160 };
        internal readonly CheckBox zeitreihe = new CheckBox { Text = Resources.chkZeitreihe, AutoSize = true };
        /// <summary>
        /// Both are assigned once in the constructor by Tabelle; only ausgaben gets the Variabel
        /// column.
        /// </summary>
        internal readonly RadGridView einnahmen, ausgaben;
        /// <summary>
        /// Null until the first DocumentChanged.
        /// </summary>
        private ProjectPackage pp;
        /// <summary>
        /// Null while no project is selected; ZeigeErgebnis and SimuLieren test for that, but the
        /// row commands use it directly.
        /// </summary>
        private Project prj;

        public Form1(string[] args)
        {
            Text = AppName;
            Size = new Size(1000, 720);
            // The events are subscribed before ProcessCommandline runs at the end of the
            // constructor, so a document set up from the command line already reaches
            // DocumentChanged.
            handler = new DocumentHandler("Risikoaggregation.xml", ".xml", new ProjectPackageStreamer(), current, this, AppName);
            current.DocumentChanged += DocumentChanged;
            current.DocumentInfoChanged += DocumentInfoChanged;

            var datei = new ToolStripMenuItem(Resources.menuDatei);
            datei.DropDownItems.Add(Resources.menuNeu, null, (s, e) => handler.CmdFileNew());
            datei.DropDownItems.Add(Resources.menuOeffnen, null, (s, e) => handler.CmdFileOpen());
            datei.DropDownItems.Add(Resources.menuSpeichern, null, (s, e) => handler.CmdFileSave());
            datei.DropDownItems.Add(Resources.menuSpeichernUnter, null, (s, e) => handler.CmdFileSaveAs());
            datei.DropDownItems.Add(new ToolStripSeparator());
            var beenden = (ToolStripMenuItem)datei.DropDownItems.Add(Resources.menuBeenden, null, (s, e) => Close());
            // The recent-files list receives the file menu together with its exit item.
            handler.recentfiles.initmenu(datei, beenden);
            var menu = new MenuStrip();
            menu.Items.Add(datei);
            menu.Items.Add(Resources.menuSimulieren, null, (s, e) => Simulieren());

            var oben = new Panel { Dock = DockStyle.Top, Height = 120 };
            var wahl = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown };
            wahl.Controls.Add(projekte);
            wahl.Controls.Add(Knopf(Resources.btnProjektNeu, ProjektNeu));
            wahl.Controls.Add(Knopf(Resources.btnProjektLoeschen, ProjektLoeschen));
            wahl.Controls.Add(zeitreihe);
            oben.Controls.Add(wahl);
            oben.Controls.Add(input);
            // A negative index, as with an empty list, passes null so the grids unbind.
            projekte.SelectedIndexChanged += (s, e) => SetProject(projekte.SelectedIndex < 0 ? null : pp.Projekt(projekte.SelectedIndex));
            zeitreihe.CheckedChanged += (s, e) =>
            {
                // Returns when the package already holds the value. This happens when
                // DocumentChanged copies the flag into the box, so loading does not mark the
                // document unsaved.
                if (pp.Zeitreihe == zeitreihe.Checked)
                    return;
                pp.Zeitreihe = zeitreihe.Checked;
                current.IsUnsaved = true;
            };

            var linien = new SplitContainer { Dock = DockStyle.Fill, Orientation = Orientation.Horizontal };
            einnahmen = Tabelle(linien.Panel1, Resources.Einnahmen, false);
            ausgaben = Tabelle(linien.Panel2, Resources.Ausgaben, true);

            var unten = new Panel { Dock = DockStyle.Bottom, Height = 250 };
            unten.Controls.Add(chart);
            unten.Controls.Add(result);
            // Only children that exist on the chart at this point get the double-click handler.
            foreach (Control c in chart.Controls)
                c.DoubleClick += (s, e) => GrafikGross();

            // Docked controls are laid out in reverse order of adding: the menu takes the top edge
            // first, then oben, unten takes the bottom, and linien fills what remains.
            Controls.Add(linien);
            Controls.Add(unten);
            Controls.Add(oben);
            Controls.Add(menu);
            MainMenuStrip = menu;
            // Closing is cancelled whenever the handler will not discard the current document.
            FormClosing += (s, e) => e.Cancel = !handler.CanDiscard();
            FormClosed += (s, e) =>
            {
                handler.OnExit();
                Evdavik.GlobalRes.My.Settings.Save();
            };
            // The shared CurrentDocument can outlive this form, so its handlers are removed on
            // dispose.
            Disposed += (s, e) =>
            {
                current.DocumentChanged -= DocumentChanged;
                current.DocumentInfoChanged -= DocumentInfoChanged;
            };

            handler.ProcessCommandline(args);
        }

        private static Button Knopf(string text, Action aktion)
        {
            var b = new Button { Text = text, AutoSize = true };
            b.Click += (s, e) => aktion();
            return b;
        }

        /// <summary>
        /// A grid of payment lines with buttons to insert, remove and move lines.
        /// </summary>
        private RadGridView Tabelle(Control parent, string titel, bool kosten)
        {
            // Columns bind to line properties by name. New rows cannot be added in the grid
            // itself, so lines are added only through ZeileNeu.
            var grid = new RadGridView { Dock = DockStyle.Fill, AutoGenerateColumns = false, AllowAddNewRow = false, AutoSizeColumnsMode = GridViewAutoSizeColumnsMode.Fill };
            grid.Columns.Add(new GridViewTextBoxColumn("Name") { HeaderText = Resources.colName, Width = 200 });
            // Shows the translated distribution name while storing its key.
            grid.Columns.Add(new GridViewComboBoxColumn("Verteilung")
            {
                HeaderText = Resources.colVerteilung,
                Width = 160,
                DataSource = Program.TranslateDistribution.ToList(),
                ValueMember = "Key",
                DisplayMember = "Value"
            });
            // The parameter cell edits the line's Distribution object.
            grid.Columns.Add(new CabinetColumn("Distribution") { HeaderText = Resources.colParameter, Width = 200 });
            grid.Columns.Add(new GridViewCheckBoxColumn("Operativ") { HeaderText = Resources.colOperativ, Width = 60 });
            if (kosten)
                grid.Columns.Add(new GridViewDecimalColumn("Variabel") { HeaderText = Resources.colVariabel, Width = 60 });

            var leiste = new FlowLayoutPanel { Dock = DockStyle.Top, AutoSize = true };
            leiste.Controls.Add(new Label { Text = titel, AutoSize = true, Font = new Font(Font, FontStyle.Bold), Margin = new Padding(3, 8, 12, 0) });
            leiste.Controls.Add(Knopf(Resources.btnZeileNeu, () => ZeileNeu(grid)));
            leiste.Controls.Add(Knopf(Resources.btnZeileLoeschen, () => ZeileLoeschen(grid)));
            leiste.Controls.Add(Knopf(Resources.btnZeileHoch, () => Verschieben(grid, -1)));
            leiste.Controls.Add(Knopf(Resources.btnZeileRunter, () => Verschieben(grid, 1)));
            // The grid is added before the toolbar so the toolbar docks at the top and the grid
            // fills the rest.
            parent.Controls.Add(grid);
            parent.Controls.Add(leiste);
            return grid;
        }

        private Zahlungsinventar Inventar(RadGridView grid)
        {
            // Any grid other than einnahmen maps to the costs; prj must not be null.
            return grid == einnahmen ? prj.Einnahmen : prj.Ausgaben;
        }

        private static int Zeile(RadGridView grid)
        {
            // -1 when no row is current.
            return grid.CurrentRow?.Index ?? -1;
        }

        internal void ZeileNeu(RadGridView grid)
        {
            // Inserts below the current row; with no current row i is 0 and the line goes first.
            // The new row becomes current, which relies on the grid already showing the inserted
            // line.
            int i = Zeile(grid) + 1;
            Inventar(grid).InsertAt(i);
            grid.CurrentRow = grid.Rows[i];
        }

        internal void ZeileLoeschen(RadGridView grid)
        {
            // Nothing is removed without a current row.
            if (Zeile(grid) >= 0)
                Inventar(grid).RemoveAt(Zeile(grid));
        }

        internal void Verschieben(RadGridView grid, int richtung)
        {
            int i = Zeile(grid);
            // Example: with three rows, row 1 moving down swaps with row 2, while row 2 moving
            // down returns because 3 >= Count.
            if (i < 0 || i + richtung < 0 || i + richtung >= grid.Rows.Count)
                return;
            // The grid is detached while the list holds one line twice between the two steps.
            object quelle = grid.DataSource;
            grid.DataSource = null;
            Inventar(grid).SwapLines(i, i + richtung);
            grid.DataSource = quelle;
            // Keeps the moved line selected at its new position.
            grid.CurrentRow = grid.Rows[i + richtung];
        }

        private void DocumentInfoChanged(Evdavik.BaseData.IDocumentInformation info)
        {
            // Example title: "Risikoaggregation - name.xml *" for an unsaved named file; without a
            // file only the app name and the mark remain.
            Text = AppName + (current.CurrentFileInfo == null ? "" : " - " + current.CurrentFileInfo.Name) + (current.IsUnsaved ? " *" : "");
        }

        private void DocumentChanged(CurrentDocument c)
        {
            // The document must be a ProjectPackage, or this cast throws.
            pp = (ProjectPackage)c.Document;
            Program.CurrentDocument = pp;
            input.Package = pp;
            zeitreihe.Checked = pp.Zeitreihe;
            // A change of the package's Zeitreihe rebuilds the titles from Titel(pp) and keeps the
            // current project selected.
            pp.ZeitreiheChanged += p => Projektliste(prj);
            // Selects the first project; with none, FirstOrDefault passes null and IndexOf decides
            // the index.
            Projektliste(pp.Projects.FirstOrDefault());
        }

        private void Projektliste(Project auswahl)
        {
            projekte.Items.Clear();
            foreach (Project p in pp.Projects)
                projekte.Items.Add(p.Titel(pp));
            // Setting the index raises SelectedIndexChanged when it changes, and that leads to
            // SetProject.
            projekte.SelectedIndex = pp.IndexOf(auswahl);
        }

        private void SetProject(Project project)
        {
            prj = project;
            // Binding lists route grid edits into the inventories; a null project unbinds both
            // grids.
            einnahmen.DataSource = prj?.Einnahmen.AsBindingList();
            ausgaben.DataSource = prj?.Ausgaben.AsBindingList();
            ZeigeErgebnis();
        }

        internal void ProjektNeu()
        {
            // The current project is passed as the second constructor argument; the document start
            // in the streamer passes null there.
            var neu = new Project(pp.NewProjektName(), prj);
            pp.AddProjekt(neu);
            Projektliste(neu);
        }

        internal void ProjektLoeschen()
        {
            // With fewer than two projects nothing is removed, so this command never empties the
            // package.
            if (pp.Projects.Length < 2)
                return;
            pp.RemoveProjekt(prj);
            current.IsUnsaved = true;
            // After removal the first remaining project is selected.
            Projektliste(pp.Projects.First());
        }

        internal void Simulieren()
        {
            if (prj == null)
                return;
            BeginWaitCursor();
            try
            {
                // Balance values come from the package, and the rating limit comes from the user
                // settings.
                var bilanz = new Bilanz { Eigenkapital = pp.eigenkapital, Bilanzsumme = pp.bilanzsumme, CE = pp.CE, RatingGrenze = Settings.Default.RatingGrenze };
                prj.Sim = Project.Simulate2(prj.Einnahmen, prj.Ausgaben, bilanz, pp);
                ZeigeErgebnis();
            }
            catch (Exception ex)
            {
                // Errors are reported instead of propagating, and finally restores the cursor in
                // both cases.
                ErrorHandler.ReportError(ex);
            }
            finally
            {
                EndWaitCursor();
            }
        }

        /// <summary>
        /// Shows the project's results; an empty result (NoSimulation) clears the controls.
        /// </summary>
        private void ZeigeErgebnis()
        {
            simulergebnisse sim = prj?.Sim;
            // A missing simulation and a result without GewinnNachSteuern are both treated as
            // empty.
            bool leer = sim?.GewinnNachSteuern == null;
            chart.Visible = !leer;
            if (leer)
            {
                result.ClearResults();
                input.SetResults(string.Empty, string.Empty, string.Empty);
                return;
            }
            result.SetResults(sim, prj, pp);
            chart.SetResults(sim);
            // Shows probabilities and the rating with two decimals in percent; the rating is built
            // from the means of EKQ and ROCE.
            input.SetResults(sim.EKVerlustWkt.ToString("0.00%"), sim.Bestandsgefährdung.ToString("0.00%"),
                new Project.EKQ_ROCE(sim.EKQ.mw, sim.ROCE.mw).Rating.ToString("0.00%"));
        }

        /// <summary>
        /// The profit after tax in a larger MS Chart; Ctrl+C copies it as an image.
        /// </summary>
        internal Form GrafikGross()
        {
            simulergebnisse sim = prj?.Sim;
            // Returns null with no result, so callers must expect no form.
            if (sim?.GewinnNachSteuern == null)
                return null;
            var f = new DistributionChartFormatter();
            f.Chart.ChartAreas.Add(new System.Windows.Forms.DataVisualization.Charting.ChartArea("Default"));
            f.Axis(f.Chart.ChartAreas[0]);
            f.MainTitle(Resources.Profit);
            // The plan value is the after-tax profit of planned revenue minus planned costs.
            f.AddSeries(Resources.Profit, sim.GewinnNachSteuern, true, sim.VGewinn, "#,##0",
                pp.GewinnNachSteuern(prj.Einnahmen.Planwert - prj.Ausgaben.Planwert), 0.95f, 0.99f);
            f.Chart.Dock = DockStyle.Fill;
            // KeyPreview lets the form receive Ctrl+C before the chart does.
            var form = new Form { Text = Resources.Profit, Size = new Size(840, 360), KeyPreview = true };
            form.Controls.Add(f.Chart);
            form.KeyDown += (s, e) =>
            {
                if (e.Control && e.KeyCode == Keys.C)
                {
                    // Captures the chart at its current on-screen size.
                    var bild = new Bitmap(f.Chart.Width, f.Chart.Height);
                    f.Chart.DrawToBitmap(bild, new Rectangle(Point.Empty, bild.Size));
                    Clipboard.SetImage(bild);
                }
            };
            // Shown as a window owned by the main form, without blocking it.
            form.Show(this);
            return form;
        }

        public string AppName { get; set; } = "Risikoaggregation";

        public void BeginWaitCursor()
        {
            // UseWaitCursor covers the form's controls, and Cursor.Current switches the cursor
            // immediately.
            UseWaitCursor = true;
            Cursor.Current = Cursors.WaitCursor;
        }

        public void EndWaitCursor()
        {
            UseWaitCursor = false;
            Cursor.Current = Cursors.Default;
        }

        public void HideSplash()
        {
        }
    }
}
