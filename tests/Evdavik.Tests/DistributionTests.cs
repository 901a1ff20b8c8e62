/*
 * Tests of the distribution factory registry and of Cabinet, which holds either a fixed value or a
 * picked distribution illustration. They also cover its compact, full and legacy XML forms, the
 * WinForms editors, DoubleBox validation, the drop-down type editor, the grid column, DynXML mixed
 * lists and NumberFormats. A static constructor fills the shared Distributions registry once, and
 * one test registers into it and restores it, so test order must not change what it holds.
 * Controls are driven by setting Text and then calling their protected On… handlers through
 * Reflect.Call, in place of keyboard and focus events.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Xml;
using System.Xml.Serialization;
using Evdavik.BaseCtrl;
using Evdavik.Destiny;
using Evdavik.Distribution;
using Evdavik.DynXML;
using teldarel.common;
using Xunit;

namespace Evdavik.Tests
{
    public class DistributionTests
    {
        /// <summary>
        /// Runs once before the first test of this class; registers nine factories in the global
        /// registry that CreateControl loops and Cabinet lookups read.
        /// </summary>
        static DistributionTests()
        {
            foreach (DistributionFactory f in new DistributionFactory[] { new Fix(), new GleichverteilungInterval(),
                new Normalverteilung(), new Dreiecksverteilung(), new LogNormalverteilung(), new MetaNormalverteilung(),
                new MetaLogNormalverteilung(), new NormalParetoVerteilung(), new MetaNormalParetoNormalVerteilung() })
                Distributions.Register(f);
        }

        /// <summary>
        /// A default currency plus a percent format with exponent −2, so a typed 2 stands for 0.02
        /// and a typed 10 for 0.1.
        /// </summary>
        static NumberFormats Formats()
        {
            var nf = new NumberFormats();
            nf.Add(new currency());
            nf.Add(new currency() { text = "%", digits = 1, exponent = -2, name = "percent" });
            return nf;
        }

        /// <summary>
        /// Depth-first, pre-order walk over all descendants of c, not including c itself.
        /// </summary>
        static IEnumerable<Control> All(Control c)
        {
            foreach (Control x in c.Controls)
            {
                yield return x;
                foreach (Control y in All(x)) yield return y;
            }
        }

        /// <summary>
        /// First throws InvalidOperationException if no DoubleBox has that name.
        /// </summary>
        static DoubleBox Box(Control c, string name)
        {
            return All(c).OfType<DoubleBox>().First(b => b.Name == name);
        }

        static void Type(DoubleBox box, string text)
        {
            box.Text = text;
            // Validating is what makes the box parse and check its text, as it would when focus
            // leaves it.
            Reflect.Call(box, "OnValidating", new CancelEventArgs());
        }

        static string Xml(Cabinet c)
        {
            var sw = new StringWriter();
            new XmlSerializer(typeof(Cabinet)).Serialize(sw, c);
            return sw.ToString();
        }

        static Cabinet Load(string xml)
        {
            return (Cabinet)new XmlSerializer(typeof(Cabinet)).Deserialize(new StringReader(xml));
        }

        [Fact]
        public void E9_CabinetCreatesTheDistributionOfEachFactory()
        {
            // A non-zero fixed value yields a Constant drawing that value; zero yields the shared
            // Constant.Zero instance itself.
            var c = new Cabinet() { FixedValue = 2.5 };
            Assert.Equal(2.5, c.CreateDistribution().Draw());
            c.FixedValue = 0;
            Assert.Same(Constant.Zero, c.CreateDistribution());

            // Lookup ignores case, since the factory is registered as "uniform".
            c.Picked = "Uniform";
            Assert.True(((IllustrateUniform)c.PickedIllustration).interval);
            var u = (IllustrateUniform)c.PickedIllustration;
            u.Min = 2; u.Max = 5;
            // With Min 2 and Max 5 the median is (2+5)/2 = 3.5.
            Assert.Equal(3.5, c.CreateDistribution().Draw(0.5), 9);

            c.Picked = "normal";
            var n = (IllustrateNormal)c.PickedIllustration;
            // With an absolute deviation and ew still at its default, the median is 0; setting ew
            // to 10 moves it to 10.
            n.Absolute = true; n.DevAbsolute = 1;
            Assert.Equal(0.0, c.CreateDistribution().Draw(0.5), 9);
            n.ew = 10;
            Assert.Equal(10.0, c.CreateDistribution().Draw(0.5), 9);

            c.Picked = "dreieck";
            var d = (IllustrateDreieck)c.PickedIllustration;
            d.Min = 1; d.Mod = 2; d.Max = 3;
            Assert.Equal(2.0, c.CreateDistribution().Draw(0.5), 9);

            c.Picked = "MetaLogNormal";
            var m = (VerteilungMetaLogNormal)c.PickedIllustration;
            m.ew.FixedValue = 100; m.DevAbsolute.FixedValue = 10;
            // No seeded generator here, so only a wide range around ew 100 is checked.
            double x = c.CreateDistribution().Draw();
            Assert.InRange(x, 40, 250);

            c.Picked = "MetaParetoNormal";
            var p = (VerteilungMetaParetoNormal)c.PickedIllustration;
            p.ew.FixedValue = 100; p.DevAbsolute.FixedValue = 10; p.grenze.FixedValue = 0.05; p.potenz.FixedValue = 3;
            Assert.IsType<MetaParetoNormalDistribution>(c.CreateDistribution());
        }

        [Fact]
        public void E9_RegistryReplacesByKeyIgnoresCaseAndGivesOneSpecPerIllustration()
        {
            // GetSafe ignores case and returns null, not an exception, for an unknown name.
            Assert.IsType<Fix>(Distributions.GetSafe("FIX"));
            Assert.Null(Distributions.GetSafe("nothing"));
            // Registering under an existing key replaces the factory; registering
            // GleichverteilungInterval again restores what the static constructor set up.
            Distributions.Register(new Gleichverteilung());
            Assert.IsType<Gleichverteilung>(Distributions.GetSafe("uniform"));
            Distributions.Register(new GleichverteilungInterval());
            Assert.Equal(1, Distributions.Registered.Count(f => f.Name == "uniform"));
            // One XML specification per registered factory, none marked default.
            var specs = Distributions.XMLSpecifications.ToList();
            Assert.Equal(Distributions.Registered.Count, specs.Count);
            Assert.DoesNotContain(specs, s => s.IsDefault);
            // Reading PickedIllustration throws when the picked name has no factory.
            Assert.Throws<InvalidOperationException>(() => new Cabinet() { Picked = "nothing" }.PickedIllustration);
        }

        [Fact]
        public void E9_CabinetXmlCompactAndFullFormKeepUnknownAndReadLegacy()
        {
            // A Cabinet holding only a fixed value is written compactly, with the value as the
            // element text.
            string compact = Xml(new Cabinet() { FixedValue = 2.5 });
            Assert.Contains(">2.5</Cabinet>", compact);
            Assert.Equal(2.5, Load(compact).FixedValue);

            var c = new Cabinet() { Picked = "dreieck" };
            ((IllustrateDreieck)c.PickedIllustration).Mod = 7;
            // An unknown element is added by hand; it must survive a load and reappear on the next
            // save.
            string full = Xml(c).Replace("</Cabinet>", "<Foo a=\"1\" /></Cabinet>");
            Assert.Contains("<Triangular>", full);
            Assert.Contains("<Picked>dreieck</Picked>", full);
            Cabinet back = Load(full);
            Assert.Equal(7, ((IllustrateDreieck)back.PickedIllustration).Mod);
            Assert.Contains("<Foo a=\"1\" />", Xml(back));

            // Legacy input: Plan is read as the mode, and stdabw as the relative deviation.
            back = Load("<Cabinet><Triangular><Name>dreieck</Name><Min>1</Min><Plan>4</Plan><Max>9</Max></Triangular>" +
                "<Normal><Name>normal</Name><ew>200</ew><stdabw>0.1</stdabw></Normal><Picked>dreieck</Picked></Cabinet>");
            Assert.Equal(4, ((IllustrateDreieck)back.PickedIllustration).Mod);
            Assert.Equal(0.1, ((IllustrateNormal)back.GetIllustration("normal", false)).DevRelative);
            // Here Absolute is true but only stdabw is given, so the absolute deviation is derived
            // as ew × relative = 200 × 0.1 = 20.
            back = Load("<Cabinet><Normal><Name>normal</Name><Absolute>true</Absolute><ew>200</ew><stdabw>0.1</stdabw></Normal></Cabinet>");
            Assert.Equal(20, ((IllustrateNormal)back.GetIllustration("normal", false)).GetDevAbsolute(), 9);
        }

        [Fact]
        public void E10_EachEditorPanelLoadsAndWritesBack()
        {
            var nf = Formats();
            // Exponent 3 scales typed input: "2" in a currency box stores 2000 and is shown again
            // in thousands with one digit.
            nf.currency.exponent = 3; nf.currency.exponenttext = "Tsd."; nf.currency.digits = 1;
            // Every registered factory must supply an editor that writes typed values back into
            // its illustration.
            foreach (DistributionFactory f in Distributions.Registered)
            {
                Illustration ill = f.CreateIllustration();
                var ctrl = (Control)f.CreateControl();
                ((IDistributionControl)ctrl).SetParameter(ill, nf);
                // Editors without a currency box (the meta ones) edit through a CabinetTextControl
                // instead, handled in the else branch.
                DoubleBox box = All(ctrl).OfType<DoubleBox>().FirstOrDefault(b => b.Format == nf.currency);
                if (box != null)
                {
                    Type(box, "2");
                    // The test does not know which property the box is bound to, so it looks for
                    // 2000 among all double properties of the illustration.
                    Assert.Contains(2000.0, ill.GetType().GetProperties().Where(pi => pi.PropertyType == typeof(double))
                        .Select(pi => (double)pi.GetValue(ill, null)));
                    Assert.Equal(nf.currency.format(2000, NumberFormatFlag.NF_WITHOUT_UNIT), box.Text);
                }
                else
                {
                    var text = All(ctrl).OfType<CabinetTextControl>().First();
                    var tb = All(text).OfType<TextBox>().First();
                    // Modified must be true, or validation does not take the text over.
                    tb.Text = "3"; tb.Modified = true;
                    Reflect.Call(tb, "OnValidated", EventArgs.Empty);
                    Assert.Equal(3.0, text.Cabinet.FixedValue);
                }
            }
            var fix = new IllustrateFix() { hoehe = 1500 };
            var ef = new EditorFix();
            ef.SetParameter(fix, nf);
            // The unit label joins the exponent text with the currency unit.
            Assert.Equal("Tsd. €", All(ef).First(x => x.Name == "cur1").Text);
            Assert.Equal(nf.currency.format(1500, NumberFormatFlag.NF_WITHOUT_UNIT), Box(ef, "hoehe").Text);
            // Changing the illustration after SetParameter must update the bound box.
            fix.hoehe = 500;
            Assert.Equal(nf.currency.format(500, NumberFormatFlag.NF_WITHOUT_UNIT), Box(ef, "hoehe").Text);
        }

        [Fact]
        public void E10_ParetoNormalBoxesBindTheirOwnProperties()
        {
            var ill = new IllustrateNormalPareto();
            var ed = new EditorParetoNormal();
            ed.SetParameter(ill, Formats());
            // The percent boxes store 10 as 0.1 and 2 as 0.02, while the absolute box stores 5 as
            // given.
            Type(Box(ed, "StdAbwAbsolute"), "5");
            Type(Box(ed, "StdAbwRelative"), "10");
            Type(Box(ed, "PotenzBox"), "4");
            Type(Box(ed, "QuantilBox"), "2");
            Assert.Equal(5, ill.DevAbsolute);
            Assert.Equal(0.1, ill.DevRelative, 12);
            Assert.Equal(4, ill.potenz);
            Assert.Equal(0.02, ill.grenze, 12);
            // The relative deviation was typed after the absolute one, and Absolute is false
            // afterwards.
            Assert.False(ill.Absolute);
        }

        [Fact]
        public void DoubleBoxRejectsOutOfRangeAndUnparsableInput()
        {
            // MinExclusive with MinValue 0 makes "0" invalid, just as the unparsable "x" is.
            var box = new DoubleBox() { MinValue = 0, MinExclusive = true, ErrorProvider = new ErrorProvider() };
            int validated = 0;
            box.ValueValidated += v => validated++;
            Type(box, "0");
            Type(box, "x");
            // After invalid input Value is NaN and the error provider shows a message.
            Assert.True(double.IsNaN(box.Value));
            Assert.NotEqual("", box.ErrorProvider.GetError(box));
            Type(box, "1");
            // Typing the same valid value twice raises ValueValidated only once, and the error is
            // cleared.
            Type(box, "1");
            Assert.Equal(1, box.Value);
            Assert.Equal(1, validated);
            Assert.Equal("", box.ErrorProvider.GetError(box));
        }

        /// <summary>
        /// Serves as both service provider and editor service; GetService returns itself for any
        /// type. DropDownControl is called synchronously with the drop-down content, where it picks
        /// "dreieck", types Max 9 and expects a chart of three points.
        /// </summary>
        class Picker : IServiceProvider, IWindowsFormsEditorService
        {
            public object GetService(Type t) { return this; }
            public void CloseDropDown() { }
            public DialogResult ShowDialog(Form f) { return DialogResult.None; }
            public void DropDownControl(Control c)
            {
                var list = All(c).OfType<ListBox>().First();
                list.SelectedItem = "dreieck";
                Type(Box(All(c).OfType<EditorDreieck>().First(), "Max"), "9");
                Assert.Equal(3, All(c).OfType<System.Windows.Forms.DataVisualization.Charting.Chart>().First().Series[0].Points.Count);
            }
        }

        [Fact]
        public void E10_CabinetDropDownPicksAndEditsADistribution()
        {
            var c = new Cabinet() { FixedValue = 1 };
            // EditValue calls Picker.DropDownControl before returning, so the pick and the edit
            // are visible right after.
            new CabinetUITypeEditor().EditValue(null, new Picker(), c);
            Assert.Equal("dreieck", c.Picked);
            Assert.Equal(9, ((IllustrateDreieck)c.PickedIllustration).Max);

            var text = new CabinetTextControl() { Cabinet = c };
            var tb = All(text).OfType<TextBox>().First();
            // The text control shows the picked name; typing a number turns the Cabinet back into
            // a fixed value.
            Assert.Equal("dreieck", tb.Text);
            tb.Text = "3"; tb.Modified = true;
            Reflect.Call(tb, "OnValidated", EventArgs.Empty);
            Assert.True(c.IsFix);
            Assert.Equal(3, c.FixedValue);
        }

        [Fact]
        public void E10_GridColumnEditsCabinetAndNumberCells()
        {
            // The grid sits on a shown form for editing and the drop-down; the finally block
            // disposes the form even when an assert fails.
            var grid = new DataGridView() { AllowUserToAddRows = false };
            var col = new CabinetColumn() { NFC = Formats() };
            grid.Columns.Add(col);
            var form = new Form();
            form.Controls.Add(grid);
            form.Show();
            try
            {
                var c = new Cabinet() { FixedValue = 1 };
                // Row 0 holds a Cabinet and row 1 a plain double; editing both to 4 changes the
                // Cabinet in place but replaces the double.
                grid.Rows.Add(c);
                grid.Rows.Add(2.0);
                foreach (int row in new[] { 0, 1 })
                {
                    grid.CurrentCell = grid.Rows[row].Cells[0];
                    Assert.True(grid.BeginEdit(true));
                    var ed = (CabinetTextGridControl)grid.EditingControl;
                    var tb = All(ed).OfType<TextBox>().First();
                    // Modified is set first so the edit is taken over on EndEdit.
                    tb.Modified = true;
                    tb.Text = "4";
                    Assert.True(grid.EndEdit());
                }
                Assert.Same(c, grid.Rows[0].Cells[0].Value);
                Assert.Equal(4, c.FixedValue);
                Assert.Equal(4.0, grid.Rows[1].Cells[0].Value);
                // The new row's empty cell starts editing at 0.
                grid.AllowUserToAddRows = true;
                grid.CurrentCell = grid.Rows[2].Cells[0];
                Assert.True(grid.BeginEdit(true));
                Assert.Equal(0.0, ((CabinetTextGridControl)grid.EditingControl).EditedValue.DoubleValue);
                grid.CancelEdit();
                // a null or DBNull value is shown and edited as zero, like the new row's empty one
                foreach (object leer in new object[] { null, DBNull.Value })
                {
                    grid.Rows[1].Cells[0].Value = leer;
                    Assert.Equal(new currency().format(0.0), grid.Rows[1].Cells[0].FormattedValue);
                    grid.CurrentCell = grid.Rows[1].Cells[0];
                    Assert.True(grid.BeginEdit(true));
                    Assert.Equal(0.0, ((CabinetTextGridControl)grid.EditingControl).EditedValue.DoubleValue);
                    grid.CancelEdit();
                }
                // a click on the cell's drop-down button opens the picker at once, also when the
                // cell is in edit already (Mono puts it there before the click), and leaves no request
                foreach (string pick in new[] { "dreieck", "normal" })
                {
                    // The drop-down form opens modally during OnMouseDown, so a timer finds the
                    // other visible form after 200 ms, picks the item and hides it.
                    var t = new Timer() { Interval = 200 };
                    t.Tick += delegate
                    {
                        t.Stop();
                        Form dd = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f != form && f.Visible);
                        if (dd == null) return;
                        All(dd).OfType<ListBox>().First().SelectedItem = pick;
                        dd.Hide();
                    };
                    t.Start();
                    // X is the column width minus 5, i.e. inside the cell's drop-down button on
                    // the right edge.
                    Reflect.Call(grid.Rows[0].Cells[0], "OnMouseDown",
                        new DataGridViewCellMouseEventArgs(0, 0, grid.Columns[0].Width - 5, 5, new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)));
                    // Pumps messages for at most about a second until the timer has stopped
                    // itself.
                    for (int i = 0; i < 100 && t.Enabled; i++) { Application.DoEvents(); System.Threading.Thread.Sleep(10); }
                    Assert.Equal(pick, c.Picked);
                }
                Assert.True(grid.IsCurrentCellInEditMode);
                // The private flag m_DropImmediatly must be reset after the drop-down, read
                // through reflection.
                Assert.False((bool)typeof(CabinetCell).GetField("m_DropImmediatly", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(grid.Rows[0].Cells[0]));
                // CellTemplate accepts only CabinetCell; any other cell type throws
                // InvalidCastException.
                Assert.Throws<InvalidCastException>(() => col.CellTemplate = new DataGridViewTextBoxCell());
            }
            finally
            {
                form.Dispose();
            }
        }

        /// <summary>
        /// DynClass with two specifications; elements named Fix and Triangular load as those
        /// illustrations, and anything else is kept aside.
        /// </summary>
        public class Mixed : DynClass
        {
            ArrayList m_items = new ArrayList();
            [XmlIgnore]
            public override IList dynobjects { get { return m_items; } }
            [XmlIgnore]
            public override IEnumerable<IDynXMLSpecification> specs
            {
                get { return new IDynXMLSpecification[] { new UniversalSpec(typeof(IllustrateFix)), new UniversalSpec(typeof(IllustrateDreieck)) }; }
            }
        }

        [XmlType(Namespace = "urn:x")]
        public class Plain { public double A; }

        [XmlRoot(Namespace = "urn:x")]
        public class PlainRoot { public double A; }

        [Fact]
        public void E10_DynXmlKeepsAMixedList()
        {
            var m = (Mixed)new XmlSerializer(typeof(Mixed)).Deserialize(new StringReader(
                "<Mixed><Fix><hoehe>1</hoehe></Fix><Other>x</Other><Triangular><Max>3</Max></Triangular></Mixed>"));
            Assert.IsType<IllustrateFix>(m.dynobjects[0]);
            Assert.Equal(3, ((IllustrateDreieck)m.dynobjects[1]).Max);
            var sw = new StringWriter();
            new XmlSerializer(typeof(Mixed)).Serialize(sw, m);
            var doc = new XmlDocument();
            doc.LoadXml(sw.ToString());
            // On save the kept unknown element comes first, then the known objects in list order.
            Assert.Equal(new[] { "Other", "Fix", "Triangular" }, doc.DocumentElement.ChildNodes.Cast<XmlNode>().Select(x => x.Name));
            // UniversalSpec must round trip types whose namespace comes from XmlType as well as
            // from XmlRoot.
            var spec = new UniversalSpec(typeof(Plain));
            Assert.Equal(2, ((Plain)spec.Load(spec.Save(new Plain() { A = 2 }))).A);
            var root = new UniversalSpec(typeof(PlainRoot));
            Assert.Equal(3, ((PlainRoot)root.Load(root.Save(new PlainRoot() { A = 3 }))).A);
        }

        [Fact]
        public void NumberFormatsSerializeAndForwardChangesOfEachFormat()
        {
            var sw = new StringWriter();
            new XmlSerializer(typeof(NumberFormats)).Serialize(sw, Formats());
            var nf = (NumberFormats)new XmlSerializer(typeof(NumberFormats)).Deserialize(new StringReader(sw.ToString()));
            // The exponent of the percent format survives serialization.
            Assert.Equal(-2, nf.percent.exponent);
            object sender = null;
            // Changing a member format raises PropertyChanged on the collection with that format
            // as sender.
            nf.PropertyChanged += (s, e) => sender = s;
            nf.percent.digits = 2;
            Assert.Same(nf.percent, sender);
            double v;
            // Format and TryParse must round trip 0.1234 once digits is 2.
            Assert.True(nf.percent.TryParse(nf.percent.format(0.1234), out v));
            Assert.Equal(0.1234, v, 12);
            // The indexer returns null for an unknown name.
            Assert.Null(nf["nothing"]);
        }
    }
}
