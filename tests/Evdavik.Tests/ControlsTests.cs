/*
 * Tests the shared controls: the gradient base control, line boxes, radio sets, collapsible boxes,
 * catalogues, link handlers, rounded rectangles, style editors, the grouped tree grid, the
 * rich-text editor, the question form and the drag-and-drop tree. Protected event methods are
 * called by name in place of user input, and Field reads private fields. The style tests use Baum
 * to build a two-level style tree, so a child can inherit from its root. InMenu queues key presses
 * on a control before opening a styler's context menu, so the keys are handled while the menu is
 * shown.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using DDT;
using IDropTarget = DDT.IDropTarget;
using Evdavik.BaseCtrl;
using Evdavik.Styles;
using Evdavik.TGV;
using WQCtrl;
using Xunit;

namespace Evdavik.Tests
{
    public class ControlsTests
    {
        /// <summary>
        /// Reads a private instance field by name; with a wrong name GetField returns null and the
        /// call throws.
        /// </summary>
        static T Field<T>(object o, string name)
        {
            return (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);
        }

        // E11
        [Fact]
        public void BaseControlPaintsTheGradientOfBaseColors()
        {
            // Both gradient colours are red, so the centre pixel must be red whichever way the
            // gradient runs.
            BaseColors.LighterBackground = Color.Red;
            BaseColors.LightestBackground = Color.Red;
            BaseColors.ApplyDefaultColors();
            using (BaseControl c = new BaseControl { Size = new Size(50, 50) })
            using (Bitmap bmp = new Bitmap(50, 50))
            {
                c.DrawToBitmap(bmp, new Rectangle(0, 0, 50, 50));
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(25, 25).ToArgb());
            }
            // a disposed control no longer hangs on the static background event
            BaseControl weg = new BaseControl();
            weg.Dispose();
            // The static event is read by reflection and is null when no control is subscribed.
            Delegate ev = (Delegate)typeof(BaseControl).GetField("DefaultBackgroundChanged", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            Assert.True(ev == null || Array.TrueForAll(ev.GetInvocationList(), d => d.Target != weg));
        }

        [Fact]
        public void GenericJABoxStacksLinesAndSeparatorsAndHidesByTag()
        {
            GenericJABox box = new GenericJABox();
            Label a = new Label { Tag = "a" }, b = new Label { Tag = "b" };
            box.AddLine(a, 22);
            box.AddSeparator("Titel");
            box.AddLine(b, 30);
            // Lines stack from 14. Line a is 22 high and the separator another 22, so b starts at
            // 58. Hiding a takes away its 22, and the box height adds b's 30 plus 4.
            Assert.Equal(14 + 22 + 22, b.Top);
            box.HiddenLines = new[] { "a" };
            Assert.False(a.Visible);
            Assert.Equal(14 + 22, b.Top);
            Assert.Equal(14 + 22 + 30 + 4, box.Height);
        }

        [Fact]
        public void RadioCollectionSelectsByValue()
        {
            RadioCollection<int> rc = new RadioCollection<int>();
            RadioButton r1 = new RadioButton(), r2 = new RadioButton();
            rc.add(r1, 1);
            rc.add(r2, 2);
            rc.check = 2;
            Assert.True(r2.Checked);
            Assert.Equal(2, rc.check);
            // A value that no button carries unchecks every button.
            rc.check = 5;
            Assert.False(r2.Checked);
        }

        [Fact]
        public void CollapseBoxCollapsesAndExpands()
        {
            Panel parent = new Panel();
            CollapseBox box = new CollapseBox { Width = 156 };
            parent.Controls.Add(box);
            Panel child = new Panel { Height = 40 };
            box.ChildControl = child;
            // When expanded, the child is placed in the box at 144 wide, 12 less than the box.
            // Collapsing removes the child and shrinks the box to 26.
            box.Collapse(false);
            Assert.Contains(child, box.Controls.Cast<object>());
            Assert.Equal(144, child.Width);
            box.Toggle();
            Assert.True(box.Collapsed);
            Assert.DoesNotContain(child, box.Controls.Cast<object>());
            Assert.Equal(26, box.Height);
        }

        [Fact]
        public void KatalogFindsByNameIgnoringCaseAndSafeMainRefusesMissing()
        {
            Katalog k = new Katalog();
            k.Add("Vorlage", 42);
            // Lookup ignores case, and a missing name gives null. SafeMain turns that null into
            // InvalidOperationException.
            Assert.Equal(42, k["VORLAGE"]);
            Assert.Null(k["fehlt"]);
            IKatalog safe = new SafeMain(k);
            Assert.Throws<InvalidOperationException>(() => safe["fehlt"]);
        }

        [Fact]
        public void DocumentLinkItemHandlerOpensTheLink()
        {
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(dir);
            string link = Path.Combine(dir, "link.sh"), marker = Path.Combine(dir, "geoeffnet");
            // The script creates a marker file, which shows that clicking the item ran it. It
            // needs a shell and chmod.
            File.WriteAllText(link, "#!/bin/sh\ntouch " + marker + "\n");
            Process.Start("chmod", "+x " + link).WaitForExit();
            ToolStripMenuItem item = new ToolStripMenuItem();
            new DocumentLinkItemHandler(item, link);
            item.PerformClick();
            // The link starts without waiting for it, so the test polls up to 50 times at 100 ms
            // each, five seconds in all.
            for (int i = 0; i < 50 && !File.Exists(marker); i++)
                Thread.Sleep(100);
            Assert.True(File.Exists(marker));
        }

        [Fact]
        public void RoundRectangleCapsTheRadiusToTheRectangle()
        {
            RoundRectangle rr = new RoundRectangle { Radius = 10 };
            // The first arc starts on the left edge one radius down: 10 / 2.2 in a 10 high rectangle.
            Assert.InRange(rr.Path(new RectangleF(0, 0, 40, 10)).PathPoints[0].Y, 4.5f, 4.6f);
        }

        // E12
        class Knoten : IStyledObject
        {
            /// <summary>
            /// A style node whose GetStyle returns its StyleClass and whose GetChilds returns its
            /// child list.
            /// </summary>
            public StyleClass Style;
            public List<IStyledObject> Kinder = new List<IStyledObject>();
            public IEnumerable<IStyledObject> GetChilds() { return Kinder; }
            public StyleClass GetStyle() { return Style; }
        }

        static Style farbe = new Style("Farbe");

        /// <summary>
        /// Builds a root whose style sets Farbe to "blau", plus one child whose StyleClass names
        /// the root's style as parent, so the child inherits values it does not set.
        /// </summary>
        static Knoten Baum(out Knoten kind)
        {
            Knoten wurzel = new Knoten();
            wurzel.Style = new StyleClass("Wurzel", wurzel, null);
            wurzel.Style[farbe] = "blau";
            kind = new Knoten();
            kind.Style = new StyleClass("Kind", kind, wurzel.Style);
            wurzel.Kinder.Add(kind);
            return wurzel;
        }

        /// <summary>Shows c on a form and runs open, which opens a styler's menu; the keys are pressed in that menu.</summary>
        static void InMenu(Control c, Action open, params Keys[] keys)
        {
            // Showing the form gives the control a handle. BeginInvoke queues the keys for a later
            // pass of the message loop, and that pass runs inside the menu that open shows.
            using (Form form = new Form())
            {
                form.Controls.Add(c);
                form.Show();
                c.BeginInvoke((MethodInvoker)delegate
                {
                    foreach (Keys k in keys)
                    {
                        System.Windows.Forms.Message m = System.Windows.Forms.Message.Create(c.Handle, 0x100, (IntPtr)k, IntPtr.Zero);
                        c.PreProcessMessage(ref m);
                    }
                });
                open();
            }
        }

        [Fact]
        public void TextStylerShowsInheritedValueStoresEditAndResets()
        {
            Knoten kind;
            Knoten wurzel = Baum(out kind);
            StyledTextBox box = new StyledTextBox();
            TextStyler styler = new TextStyler(box);
            // The child sets no Farbe of its own, so the box shows the inherited "blau" in
            // italics.
            styler.SetStyle(new StyleData(kind.Style, farbe));
            Assert.Equal("blau", box.Text);
            Assert.True(box.Font.Italic);

            box.Text = "rot";
            // Validating stores the typed text as the child's own value and drops the italics; a
            // later change at the root no longer shows in the box.
            Reflect.Call(box, "OnValidating", new CancelEventArgs());
            Assert.Equal("rot", kind.Style[farbe]);
            Assert.False(box.Font.Italic);
            wurzel.Style[farbe] = "gelb";
            Assert.Equal("rot", box.Text);

            ContextMenu menu = (ContextMenu)typeof(ControlStyler).GetProperty("MyContextMenu", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(styler);
            // SetDefaultValue removes the child's value, so the box falls back to the root's
            // current "gelb", again in italics.
            menu.MenuItems["SetDefaultValue"].PerformClick();
            Assert.Null(kind.Style[farbe]);
            Assert.Equal("gelb", box.Text);
            Assert.True(box.Font.Italic);
            // a value set nowhere shows an empty box, which is left without storing anything
            Style leer = new Style("Leer");
            styler.SetStyle(new StyleData(kind.Style, leer));
            Reflect.Call(box, "OnValidating", new CancelEventArgs());
            Assert.Null(kind.Style[leer]);

            // a combo's red corner opens the same menu on MouseUp (Mono's ComboBox raises no MouseClick)
            StyledComboBox combo = new StyledComboBox();
            combo.Items.AddRange(new object[] { "rot", "gelb" });
            new ComboBoxStyler(combo).SetStyle(new StyleData(kind.Style, farbe));
            kind.Style[farbe] = "rot";
            // The click 20 pixels from the right edge hits the corner marker. Down and Return
            // choose an entry that clears the child's value, so the combo shows the inherited
            // "gelb".
            InMenu(combo, () => Reflect.Call(combo, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, combo.Width - 20, 2, 0)), Keys.Down, Keys.Return);
            Assert.Null(kind.Style[farbe]);
            Assert.Equal("gelb", combo.SelectedItem);
            // an inherited number equal to the selected item stays inherited when the combo validates
            Style zahl = new Style("Zahl");
            wurzel.Style[zahl] = 2;
            StyledComboBox zahlen = new StyledComboBox();
            zahlen.Items.AddRange(new object[] { 1, 2 });
            new ComboBoxStyler(zahlen).SetStyle(new StyleData(kind.Style, zahl));
            Reflect.Call(zahlen, "OnValidating", new CancelEventArgs());
            Assert.Null(kind.Style[zahl]);
        }

        [Fact]
        public void CheckBoxRadioAndSingleStylersStoreTheirEdits()
        {
            Knoten kind;
            Knoten wurzel = Baum(out kind);
            Style an = new Style("An"), wert = new Style("Wert"), wahl = new Style("Wahl");
            wurzel.Style[an] = false;
            wurzel.Style[wert] = 0.5f;
            wurzel.Style[wahl] = 1;

            CheckBox cb = new CheckBox();
            new CheckBoxStyler(cb).SetStyle(new StyleData(kind.Style, an));
            cb.Checked = true;
            Reflect.Call(cb, "OnValidating", new CancelEventArgs());
            Assert.Equal(true, kind.Style[an]);
            // a click on the marker of an inherited value opens the menu and leaves the box as it was
            kind.Style[an] = null;
            // OnClick followed by OnMouseClick near the right edge acts as a click on the marker.
            // Escape closes the menu, and the box keeps the inherited false.
            InMenu(cb, () => { Reflect.Call(cb, "OnClick", EventArgs.Empty); Reflect.Call(cb, "OnMouseClick", new MouseEventArgs(MouseButtons.Left, 1, cb.Width - 2, 1, 0)); }, Keys.Escape);
            Assert.False(cb.Checked);

            RadioCollection<int> rc = new RadioCollection<int>();
            RadioButton r1 = new RadioButton(), r2 = new RadioButton();
            rc.add(r1, 1);
            rc.add(r2, 2);
            new RadioCollectionStyler<int>(rc).SetStyle(new StyleData(kind.Style, wahl));
            // Changing the root to 2 reaches the radio set through inheritance, so r1 is
            // unchecked. Clicking r2 near its left edge stores 2 on the child.
            wurzel.Style[wahl] = 2;
            Assert.False(r1.Checked);
            Reflect.Call(r2, "OnMouseClick", new MouseEventArgs(MouseButtons.Left, 1, 1, 10, 0));
            Assert.Equal(2, kind.Style[wahl]);
            // a click on the marker opens the menu and leaves the buttons as they were (Mono's click toggles the button)
            InMenu(r1, () => { Reflect.Call(r1, "OnClick", EventArgs.Empty); Reflect.Call(r1, "OnMouseClick", new MouseEventArgs(MouseButtons.Left, 1, r1.Width - 2, 1, 0)); }, Keys.Escape);
            Assert.False(r1.Checked);

            StyledTextBox tb = new StyledTextBox();
            // The percent styler shows 0.5 as "50" and stores "25" as 0.25. A second validation
            // still shows "25", with no second scaling.
            new SinglePercentStyler(tb).SetStyle(new StyleData(kind.Style, wert));
            Assert.Equal("50", tb.Text);
            tb.Text = "25";
            Reflect.Call(tb, "OnValidating", new CancelEventArgs());
            Assert.Equal(0.25f, kind.Style[wert]);
            Reflect.Call(tb, "OnValidating", new CancelEventArgs());
            Assert.Equal("25", tb.Text);
            // the single box stores a float, which the next validation reads again
            StyledTextBox sb = new StyledTextBox();
            new SingleStyler(sb).SetStyle(new StyleData(kind.Style, wert));
            sb.Text = "3";
            Reflect.Call(sb, "OnValidating", new CancelEventArgs());
            Reflect.Call(sb, "OnValidating", new CancelEventArgs());
            Assert.Equal(3f, kind.Style[wert]);
        }

        // E13
        [Fact]
        public void TreeGridViewCollapsesAndExpandsGroupsWithTheirRows()
        {
            // GroupTitleColumn names the column that holds group titles. After
            // InitializeGroups(false), the level cell of each row is filled by hand.
            TreeGridView g = new TreeGridView { GroupTitleColumn = "Titel", AllowUserToAddRows = false };
            g.Columns.Add("Titel", "Titel");
            g.Columns.Add("Name", "Name");
            g.InitializeGroups(false);
            // Each row holds title, name and level: A at level 1, B at level 2 under A, and x and
            // y at level 3 under B.
            object[][] rows = { new object[] { "A", "", 1 }, new object[] { "B", "", 2 }, new object[] { null, "x", 3 }, new object[] { null, "y", 3 } };
            foreach (object[] r in rows)
                g.Rows[g.Rows.Add(r[0], r[1])].Cells["_GroupLevel_"].Value = r[2];
            // Collapsing B and then A hides everything below A. Expanding A shows B again, but x
            // and y stay hidden until B is expanded too.
            g.CollapseGroup(1);
            g.CollapseGroup(0);
            Assert.False(g.Rows[1].Visible);
            g.ExpandGroup(0);
            Assert.True(g.Rows[1].Visible);
            Assert.False(g.Rows[2].Visible || g.Rows[3].Visible);
            g.ExpandGroup(1);
            Assert.True(g.Rows[3].Visible);
            // a click on the first group's +/- in its row header closes it
            g.Size = new Size(200, 100);
            Rectangle kopf = g.GetRowDisplayRectangle(0, false);
            Reflect.Call(g, "OnMouseClick", new MouseEventArgs(MouseButtons.Left, 1, kopf.Left + 28, kopf.Top + 11, 0));
            Assert.False(g.Rows[1].Visible);
            g.ExpandGroup(0);
            // the group header paints its blue band across the visible columns
            using (Bitmap bmp = new Bitmap(200, 100))
            {
                g.DrawToBitmap(bmp, new Rectangle(0, 0, 200, 100));
                // The sample lies 60 pixels into row 0, the group row. Its blue must exceed its
                // red by more than 50.
                Color c = bmp.GetPixel(g.RowHeadersWidth + 60, g.ColumnHeadersHeight + 3);
                Assert.True(c.B > c.R + 50);
                // a data row paints its cells' background
                Rectangle zelle = g.GetCellDisplayRectangle(1, 2, false);
                // Cell 1,2 is the Name cell of row x, a plain data row that keeps the default cell
                // background.
                Assert.Equal(g.DefaultCellStyle.BackColor.ToArgb(), bmp.GetPixel(zelle.Right - 3, zelle.Top + 3).ToArgb());
            }
        }

        // E14
        [Fact]
        public void RTFEditorFormatsTheSelectionAndGivesItsRtf()
        {
            RTFEditor.RTFEditor ed = new RTFEditor.RTFEditor();
            RichTextBox rtb = Field<RichTextBox>(ed, "TextBox");
            ed.Text = "Hallo Welt";
            rtb.Select(0, 5);
            // Bold, italic, the colour button's own click and centring all apply to the first five
            // characters. The test expects red as the colour and the bold control word in the RTF.
            Field<ToolStripButton>(ed, "m_Bold").PerformClick();
            Field<ToolStripButton>(ed, "m_Italic").PerformClick();
            Field<ToolStripSplitButton>(ed, "m_ForeColor").PerformButtonClick();
            Field<ToolStripButton>(ed, "m_CenterAlign").PerformClick();
            Assert.True(rtb.SelectionFont.Bold && rtb.SelectionFont.Italic);
            Assert.Equal(Color.Red.ToArgb(), rtb.SelectionColor.ToArgb());
            Assert.Equal(HorizontalAlignment.Center, rtb.SelectionAlignment);
            Assert.Contains("\\b", ed.Rtf);
            Assert.Equal("Schriftart", Field<ToolStripComboBox>(ed, "m_FontName").ToolTipText);
        }

        // E15
        [Fact]
        public void WQFormLaysOutQuestionsStoresAnswersAndRemarksAndMovesOn()
        {
            // The form is 400 wide and receives q2 before q1, yet the layout places q2 below q1.
            WQForm form = new WQForm { Width = 400 };
            WQControl q1 = new WQControl("q1", "1", "Ist das so?");
            q1.AddChoice(0, "ja", "Ja");
            q1.AddChoice(1, "nein", "Nein");
            // Only q1 has a remark line, so q2's remark reads null and setting one does not throw.
            q1.RemarkLines = 1;
            q1.InitChoices();
            WQControl q2 = new WQControl("q2", "2", "Und das?");
            q2.AddChoice(0, 1, "Eins");
            q2.InitChoices();
            form.Controls.Add(q2);
            form.Controls.Add(q1);
            form.PerformLayout();
            Assert.True(q2.Top >= q1.Bottom);

            // Answers are set and read by the choice key, here "nein".
            form.set_antwort("q1", "nein");
            form.set_remark("q1", "Notiz 1");
            Assert.Equal("nein", form.get_antwort("q1"));
            Assert.Equal("Notiz 1", form.get_remark("q1"));
            Assert.Null(form.get_remark("q2"));
            form.set_remark("q2", "x");

            TreeView tv = new TreeView();
            TreeNode next = tv.Nodes.Add("weiter");
            form.NextNode = next;
            Assert.Equal("Weiter", form.ProceedText);
            // The proceed button, labelled "Weiter", selects NextNode in its tree.
            form.ProceedButton.PerformClick();
            Assert.Same(next, tv.SelectedNode);
        }

        // E16
        class Baumknoten : TreeNode, IDragData, IDropTargetSibling, IDropTarget, IDragSource
        {
            public Baumknoten() { }
            public Baumknoten(string t) : base(t) { }
            public Color DTBackColor { get; set; }
            public Rectangle DTBounds { get { return Bounds; } }
            /// <summary>
            /// Only top-level nodes report a drop parent, which is the tree view itself.
            /// </summary>
            public bool HasDragDropParent() { return Parent == null; }
            public IDropTarget DragDropParent() { return (IDropTarget)TreeView; }
            public bool CanDrop(IDataObject d) { return true; }
            /// <summary>
            /// Reads the dragged node back from data stored under the same format name that Ziehe
            /// uses to pack it.
            /// </summary>
            public IDragData FromDragData(IDataObject d) { return (IDragData)d.GetData("graph.risiko.xml"); }
            /// <summary>
            /// The node is removed before being added under this node, and SourceDeleted tells the
            /// tree the source is already gone.
            /// </summary>
            public void DropInside(DropData d) { ((TreeNode)d.element).Remove(); d.SourceDeleted = true; Nodes.Add((TreeNode)d.element); }
            public void ParentInsertChildAfter(DropData d) { }
            public void ParentInsertChildBefore(DropData d) { }
            public IDataObject CreateDragData() { return null; }
            public void DeleteSource() { Remove(); }
            public DragDropEffects GetAllowedEffects() { return DragDropEffects.Move; }
        }

        class Baumansicht : DragDropTreeView
        {
            public void Ziehe(TreeNode n, TreeNode ziel, int y, DragDropEffects erwartet = DragDropEffects.Move)
            {
                // Drag coordinates are on screen, 5 pixels into the target node at height y.
                // OnDragOver and OnDragDrop run as one drag, and the resulting effect is then
                // checked.
                Point p = PointToScreen(new Point(ziel.Bounds.Left + 5, y));
                DragEventArgs e = new DragEventArgs(new DataObject("graph.risiko.xml", n), 0, p.X, p.Y, DragDropEffects.Move, DragDropEffects.None);
                OnDragOver(e);
                OnDragDrop(e);
                Assert.Equal(erwartet, e.Effect);
            }
        }

        [Fact]
        public void DragDropTreeViewMovesBeforeAfterAndInside()
        {
            using (Form f = new Form())
            {
                Baumansicht tv = new Baumansicht { Dock = DockStyle.Fill };
                f.Controls.Add(tv);
                Baumknoten a = new Baumknoten("a"), b = new Baumknoten("b"), c = new Baumknoten("c");
                tv.Nodes.AddRange(new TreeNode[] { a, b, c });
                f.Show();
                // A drop near a node's top edge inserts before it, near its bottom edge after it,
                // and at its middle inside it.
                tv.Ziehe(c, a, a.Bounds.Top + 1);
                Assert.Equal(new[] { c, a, b }, tv.Nodes.Cast<object>());
                tv.Ziehe(c, b, b.Bounds.Bottom - 1);
                Assert.Equal(new[] { a, b, c }, tv.Nodes.Cast<object>());
                tv.Ziehe(a, b, b.Bounds.Top + b.Bounds.Height / 2);
                Assert.Same(b, a.Parent);
                Assert.Equal(new[] { b, c }, tv.Nodes.Cast<object>());
                // a node dropped on its own edge stays where it is
                tv.Ziehe(c, c, c.Bounds.Top + 1, DragDropEffects.None);
                Assert.Equal(new[] { b, c }, tv.Nodes.Cast<object>());
                // a copy leaves the node and inserts its clone
                tv.ParentInsertChildAfter(new DropData(c, DragDropEffects.Copy, b));
                Assert.Equal(new[] { "b", "c", "c" }, tv.Nodes.Cast<TreeNode>().Select(n => n.Text));
                Assert.Same(c, tv.Nodes[2]);
                // a node taken into another tree leaves the first tree no source to delete after the drag
                Baumansicht tv2 = new Baumansicht { Dock = DockStyle.Left };
                f.Controls.Add(tv2);
                Baumknoten d = new Baumknoten("d");
                tv2.Nodes.Add(d);
                // The drag source is set by hand, as if the drag had started in tv. After the drop
                // moves c under d in tv2, tv must have cleared it.
                FieldInfo quelle = typeof(DragDropTreeView).GetField("m_dragsource", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static);
                quelle.SetValue(tv, c);
                tv2.Ziehe(c, d, d.Bounds.Top + d.Bounds.Height / 2);
                Assert.Same(d, c.Parent);
                Assert.Null(quelle.GetValue(tv));
            }
        }
    }
}
