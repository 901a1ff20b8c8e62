/*
 * Shows one tab page for each library feature, all built in the constructor. Seite docks each
 * content into a new page and returns it for further setup. Pages are added as Grundelemente,
 * Stile, Baumtabelle, Text, Ziehen, Fragebogen and Simulation, so index 4 is Ziehen, which the
 * questionnaire's button selects. The last page runs a small simulation of two variables over two
 * loops of three periods and shows its log as text.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Evdavik;
using Evdavik.BaseCtrl;
using Evdavik.Styles;
using Evdavik.TGV;
using HistNav;

namespace Beispiel
{
    /// <summary>
    /// Zeigt die Steuerelemente der Evdavik-Bibliothek (E11-E16) und einen Lauf der Simulation (E8) auf je einer Seite.
    /// </summary>
    public class Steuerelemente : Form
    {
        /// <summary>
        /// Minimal IStyledObject with a style and a child list, enough for a parent and child style
        /// chain.
        /// </summary>
        class Knoten : IStyledObject
        {
            public StyleClass Style;
            public List<IStyledObject> Kinder = new List<IStyledObject>();
            public IEnumerable<IStyledObject> GetChilds() { return Kinder; }
            public StyleClass GetStyle() { return Style; }
        }

        [STAThread]
        public static void Main()
        {
            Application.Run(new Steuerelemente());
        }

        TabControl seiten = new TabControl { Dock = DockStyle.Fill };

        /// <summary>
        /// Returns the content itself so callers can cast it and keep configuring it.
        /// </summary>
        Control Seite(string titel, Control inhalt)
        {
            TabPage p = new TabPage(titel);
            inhalt.Dock = DockStyle.Fill;
            p.Controls.Add(inhalt);
            seiten.TabPages.Add(p);
            return inhalt;
        }

        public Steuerelemente()
        {
            Text = "Evdavik-Steuerelemente";
            Size = new Size(700, 500);
            Controls.Add(seiten);

            // E11: Grundelemente
            BaseControl grund = (BaseControl)Seite("Grundelemente", new BaseControl());
            GenericJABox box = new GenericJABox { Text = "Eingaben", Location = new Point(10, 10) };
            PercentBox prozent = new PercentBox { MinValue = 0, MaxValue = 100, Width = 80 };
            Label anzeige = new Label { Width = 300 };
            // The label changes only when the box raises ValueValidated; the allowed range is 0 to
            // 100.
            prozent.ValueValidated += v => anzeige.Text = "Anteil: " + v + " %";
            // The second argument is the height each line takes in the box.
            box.AddLine(prozent, 26);
            box.AddLine(anzeige, 22);
            box.AddSeparator("Auswahl");
            // Maps each radio button to its string, so the selection is set and read by value.
            RadioCollection<string> auswahl = new RadioCollection<string>();
            foreach (string s in new[] { "klein", "groß" })
            {
                RadioButton r = new RadioButton { Text = s };
                auswahl.add(r, s);
                box.AddLine(r, 22);
            }
            // Selects the button registered with "groß".
            auswahl.check = "groß";
            grund.Controls.Add(box);
            CollapseBox klapp = new CollapseBox { Text = "Mehr", Location = new Point(380, 10), Width = 250 };
            grund.Controls.Add(klapp);
            klapp.ChildControl = new TextBox { Multiline = true, Height = 80, Text = "Aufgeklappt" };
            LinkLabel link = new LinkLabel { Text = "Katalog-Eintrag öffnen", Location = new Point(380, 200), Width = 200 };
            Katalog.Main.Add(new[] { new Evdavik.GlobalRes.GenericKatalogElement("Hilfe", "https://example.org/") });
            // Links the label to the catalog entry that was added just before.
            new DocumentLinkItemHandler(link, (string)Katalog.SafeMain["hilfe"]);
            grund.Controls.Add(link);
            BaseColors.ApplyDefaultColors();

            // E12: Stile, vom Elternknoten geerbt
            Panel stile = (Panel)Seite("Stile", new Panel());
            Style farbe = new Style("Farbe"), fett = new Style("Fett");
            Knoten eltern = new Knoten(), kind = new Knoten();
            eltern.Style = new StyleClass("Eltern", eltern, null);
            // Only the parent sets values. The child's StyleClass names the parent style as its
            // base, so its boxes show the inherited blau and false until they are overridden.
            eltern.Style[farbe] = "blau";
            eltern.Style[fett] = false;
            kind.Style = new StyleClass("Kind", kind, eltern.Style);
            eltern.Kinder.Add(kind);
            StyledTextBox elterntext = new StyledTextBox { Location = new Point(10, 10), Width = 150 };
            StyledTextBox kindtext = new StyledTextBox { Location = new Point(10, 40), Width = 150 };
            CheckBox kindfett = new CheckBox { Text = "fett", Location = new Point(10, 70) };
            stile.Controls.AddRange(new Control[] { elterntext, kindtext, kindfett });
            new TextStyler(elterntext).SetStyle(new StyleData(eltern.Style, farbe));
            new TextStyler(kindtext).SetStyle(new StyleData(kind.Style, farbe));
            // The checkbox edits the child's Fett value; the text boxes edit Farbe at each level.
            new CheckBoxStyler(kindfett).SetStyle(new StyleData(kind.Style, fett));

            // E13: Baumtabelle
            TreeGridView tabelle = (TreeGridView)Seite("Baumtabelle", new TreeGridView { GroupTitleColumn = "Gruppe", AllowUserToAddRows = false });
            tabelle.Columns.Add("Gruppe", "Gruppe");
            tabelle.Columns.Add("Posten", "Posten");
            // Groups are set up before rows are added.
            tabelle.InitializeGroups(false);
            // Each row holds a group title, an item and a level: level 1 rows are groups, and
            // level 2 rows belong to the group above.
            object[][] zeilen = { new object[] { "Umsatz", null, 1 }, new object[] { null, "Inland", 2 }, new object[] { null, "Ausland", 2 }, new object[] { "Kosten", null, 1 }, new object[] { null, "Personal", 2 } };
            foreach (object[] z in zeilen)
                tabelle.Rows[tabelle.Rows.Add(z[0], z[1])].Cells[tabelle.GroupLevelColumn].Value = z[2];
            // Row 3 is the Kosten group, which therefore starts collapsed.
            tabelle.CollapseGroup(3);

            // E14: RTF-Editor
            Seite("Text", new RTFEditor.RTFEditor { Text = "Text markieren und formatieren" });

            // E16: Lesezeichen verschieben (vor, nach, in einen Ordner)
            DDT.DragDropTreeView baum = (DDT.DragDropTreeView)Seite("Ziehen", new DDT.DragDropTreeView());
            // Each folder is added both to the root's data item and as a tree node, so the data
            // and the view start with the same three children.
            FavouriteTreeNode wurzel = new FavouriteTreeNode(new FavoriteFolder("Lesezeichen"));
            foreach (string s in new[] { "Ordner A", "Ordner B", "Ordner C" })
            {
                FavoriteFolder f = new FavoriteFolder(s);
                ((FavoriteFolder)wurzel.Item).AddItem(f);
                wurzel.Nodes.Add(new FavouriteTreeNode(f));
            }
            baum.Nodes.Add(wurzel);
            wurzel.Expand();

            // E15: Fragebogen; "Weiter" wählt den Knoten im Baum
            WQCtrl.WQForm fragen = (WQCtrl.WQForm)Seite("Fragebogen", new WQCtrl.WQForm());
            WQCtrl.WQControl frage = new WQCtrl.WQControl("f1", "1", "Gibt es Währungsrisiken?", "Bitte eine Antwort wählen.");
            frage.AddChoice(0, true, "Ja");
            frage.AddChoice(1, false, "Nein");
            frage.RemarkLines = 2;
            frage.InitChoices();
            fragen.Controls.Add(frage);
            // The questionnaire's next node is the bookmark root built above.
            fragen.NextNode = wurzel;
            // Index 4 is the Ziehen page, counting from Grundelemente at 0.
            fragen.ProceedButton.Click += delegate { seiten.SelectedIndex = 4; };

            // E8: die Simulation Destiny, zwei Läufe über drei Perioden, mit Protokoll
            Evdavik.Destiny.DestinyLife sim = new Evdavik.Destiny.DestinyLife();
            // RegisterD returns an index that is later used to read the value from rp. Umsatz is
            // drawn each period from a normal distribution with mean 100 and sigma 10.
            int umsatz = sim.RegisterD(new Evdavik.Destiny.NormalDistribution { Mu = 100, Sigma = 10 }, new Evdavik.Destiny.Destiny.Drawing(Evdavik.Destiny.Destiny.DrawingType.PerPeriod), "Umsatz");
            // Zins is drawn once per loop from a constant, so it always reads 3.
            int zins = sim.RegisterD(new Evdavik.Destiny.Constant(3), new Evdavik.Destiny.Destiny.Drawing(Evdavik.Destiny.Destiny.DrawingType.PerLoop), "Zins");
            // Two loops of three periods, matching the counts in the loops below.
            sim.Start(2, 3);
            Evdavik.Destiny.RandomParameter rp = new Evdavik.Destiny.RandomParameter(0);
            // Both arguments are the same parameter object; the count of 3 matches the periods.
            sim.CreateDispensation(rp, rp, 3);
            System.IO.StringWriter protokoll = new System.IO.StringWriter();
            // The setup is logged before the runs begin.
            sim.Dump(new System.CodeDom.Compiler.IndentedTextWriter(protokoll));
            for (int lauf = 0; lauf < 2; lauf++)
            {
                // The period is reset before each loop starts.
                rp.Period = 0;
                sim.StartLoop(rp);
                for (rp.Period = 0; rp.Period < 3; rp.Period++)
                {
                    // Starting the period draws the per-period Umsatz that the log line then
                    // reads.
                    sim.StartPeriod(rp);
                    protokoll.WriteLine("Lauf {0}, Periode {1}: Umsatz {2:0.0}, Zins {3}", lauf, rp.Period, rp[umsatz], rp[zins]);
                }
            }
            Seite("Simulation", new TextBox { Multiline = true, ScrollBars = ScrollBars.Both, Text = protokoll.ToString() });
        }
    }
}
