/*
 * Tests commands, XML menus, history navigation, favourites, the frame window, zooming and table
 * settings by driving real WinForms controls. Small fakes stand in for a navigable page, a
 * zoomable panel and a status source. When a command opens a modal dialog, OnDialog hooks
 * Application.Idle so it can fill the dialog and accept it. Private handlers are called by name.
 * Several tests change static state: CommandAgent.Main, LinkItemHandler.OpenLink, StatusMessages
 * and Control.CheckForIllegalCrossThreadCalls. Only some of it is put back afterwards.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Serialization;
using Evdavik.BaseData;
using Evdavik.Commands;
using Evdavik.Controls;
using Evdavik.GlobalRes;
using HistNav;
using PagedFrameC;
using Xunit;
using Menu = Evdavik.Commands.Menu;

namespace Evdavik.Tests
{
    public class CommandsTests
    {
        /// <summary>
        /// A tree node that is its own navigation target. Its ID and short name are its text, and
        /// FullName prefixes "Seite". Leave lets a test refuse leaving, and Entered counts
        /// NavigateTo calls. ResolveNode returns the node only for its own text; saved favourites
        /// rely on this to find the page again.
        /// </summary>
        class Page : TreeNode, INavigateTarget, INodeResolver
        {
            public bool Leave = true;
            public int Entered;
            public Page(string name) : base(name) { }
            public bool IsValid() { return true; }
            public void NavigateTo() { Entered++; }
            public string NavigationID { get { return Text; } }
            public string ShortName { get { return Text; } }
            public string FullName { get { return "Seite " + Text; } }
            public string ImageKey { get { return null; } }
            public bool CanLeave() { return Leave; }
            public bool CanEnter() { return true; }
            public void BeforeEnter() { }
            public void BeforeLeave() { }
            public void AfterEnter() { }
            public void AfterLeave() { }
            public INavigateTarget ResolveNode(string name) { return name == Text ? this : null; }
        }

        /// <summary>
        /// Stands in for a zoomable detail view. Setting Zoom raises ZoomChanged, and CurrentArea
        /// is always the rectangle 1,2,3,4. ZoomTo records the requested name, and SaveArea adds
        /// the area to NamedAreas.
        /// </summary>
        class ZoomPanel : Panel, IZoomable
        {
            float m_zoom = 1;
            public string WentTo;
            public event EventHandler ZoomChanged;
            public float Zoom { get { return m_zoom; } set { m_zoom = value; if (ZoomChanged != null) ZoomChanged(this, EventArgs.Empty); } }
            public ZoomArea CurrentArea { get { return new ZoomArea(new System.Drawing.RectangleF(1, 2, 3, 4)); } set { } }
            public void ZoomTo(string name) { WentTo = name; }
            public NamedAreas NamedAreas { get; set; } = new NamedAreas();
            public void SaveArea(ZoomArea z) { NamedAreas.Add(z); }
            public ZoomAgent Agent { get; set; }
        }

        class Status : IStatusProvider
        {
            public event SetStatusHandler SetStatus;
            /// <summary>
            /// Raises SetStatus with no check, so a handler must be attached through
            /// StatusMessages.RegisterProvider before Say is called.
            /// </summary>
            public void Say(string text) { SetStatus(new StatusMessage { sender = this, text = text, progress = -1 }); }
        }

        /// <summary>Runs act on the next modal dialog of type T once it shows.</summary>
        static void OnDialog<T>(Action<T> act) where T : Form
        {
            // The variable is declared first and assigned after, so the lambda can unsubscribe
            // itself.
            EventHandler idle = null;
            idle = (s, e) =>
            {
                // Idle also fires before the dialog exists; until a visible form of type T is
                // open, the handler returns and waits for the next Idle.
                T f = Application.OpenForms.OfType<T>().FirstOrDefault(x => x.Visible);
                if (f == null) return;
                // Unsubscribing before act limits the handler to one dialog, even though act and
                // the click cause further Idle events.
                Application.Idle -= idle;
                // Once act has filled the form, its AcceptButton is clicked to close the modal
                // dialog, so the command that opened it can return.
                act(f);
                ((Button)f.AcceptButton).PerformClick();
            };
            Application.Idle += idle;
        }

        /// <summary>
        /// Serializes o to XML text and reads it back, giving a separate object built only from
        /// what XmlSerializer writes.
        /// </summary>
        static T RoundTrip<T>(T o)
        {
            XmlSerializer xs = new XmlSerializer(typeof(T));
            StringWriter w = new StringWriter();
            xs.Serialize(w, o);
            return (T)xs.Deserialize(new StringReader(w.ToString()));
        }

        [Fact]
        public void E2_CommandAgentBindsToolsSwitchesStateAndRoutesExceptions()
        {
            CommandAgent agent = new CommandAgent();
            ToolStripMenuItem menu = new ToolStripMenuItem();
            ToolStripButton button = new ToolStripButton();
            ToolStripSplitButton split = new ToolStripSplitButton();
            // The indexer returns the same command for "FileOpen" and "fileopen", so all three
            // items bind to one command. Before SetCommand they are disabled but already carry an
            // image and Ctrl+O.
            agent["FileOpen"].AddItem(menu);
            agent["fileopen"].AddItem(button);
            agent["FileOpen"].AddItem(split);
            Assert.False(menu.Enabled || button.Enabled || split.Enabled);
            Assert.NotNull(button.Image);
            Assert.Equal(Keys.O | Keys.Control, menu.ShortcutKeys);

            int runs = 0;
            // Setting the handler enables every bound item. Each of the three clicks runs it once,
            // including the split button's own button part, so runs reaches 3.
            agent.SetCommand("FileOpen", () => runs++);
            Assert.True(menu.Enabled && button.Enabled && split.Enabled);
            menu.PerformClick();
            button.PerformClick();
            split.PerformButtonClick();
            Assert.Equal(3, runs);

            // Check and Enabled set on the command are passed on to the bound items.
            agent["FileOpen"].Check = true;
            agent["FileOpen"].Enabled = false;
            Assert.True(menu.Checked && button.Checked);
            Assert.False(menu.Enabled || split.Enabled);

            ToolStripMenuItem boom = new ToolStripMenuItem();
            agent["Boom"].AddItem(boom);
            agent.SetCommand("Boom", () => { throw new InvalidOperationException("x"); });
            // With no CommandException subscriber, the handler's exception reaches the caller.
            // Once a subscriber marks it handled, the same click returns normally and the
            // subscriber sees the exception.
            Assert.Throws<InvalidOperationException>(() => boom.PerformClick());
            Exception seen = null;
            agent.CommandException += a => { seen = a.ex; a.handled = true; };
            boom.PerformClick();
            Assert.IsType<InvalidOperationException>(seen);
        }

        [Fact]
        public void E2_MenuFromXmlBuildsItemsSeparatorsAndLinks()
        {
            // In the menu XML, a label of "-" becomes a separator, and a command that is a URL
            // becomes a link item rather than a command binding.
            Menu menu = (Menu)new XmlSerializer(typeof(Menu)).Deserialize(new StringReader(
                "<Menu><Menu name='Datei' label='Datei'><Menu name='Open' command='FileOpen' label='Öffnen'/>" +
                "<Menu label='-'/><Menu name='Web' command='http://example.org/hilfe' label='Web'/></Menu></Menu>"));
            CommandAgent agent = new CommandAgent();
            int opened = 0;
            agent.SetCommand("FileOpen", () => opened++);
            PagedFrameWindow w = new PagedFrameWindow();
            w.ReplaceMenu(menu, agent);

            ToolStripMenuItem datei = (ToolStripMenuItem)w.MainMenuStrip.Items[0];
            // Only Datei sits on the strip, and its three entries keep the XML order.
            Assert.Single(w.MainMenuStrip.Items);
            Assert.Equal("Öffnen", datei.DropDownItems[0].Text);
            Assert.IsType<ToolStripSeparator>(datei.DropDownItems[1]);
            datei.DropDownItems[0].PerformClick();
            Assert.Equal(1, opened);

            // OpenLink is a static delegate. The test swaps in a recorder and restores the
            // original in finally, so later tests still open links.
            LinkItemHandler.OpenLinkDelegate open = LinkItemHandler.OpenLink;
            Assert.NotNull(open);
            string link = null;
            LinkItemHandler.OpenLink = l => link = l;
            try { datei.DropDownItems[2].PerformClick(); }
            finally { LinkItemHandler.OpenLink = open; }
            Assert.Equal("http://example.org/hilfe", link);
            w.Dispose();
        }

        [Fact]
        public void E3_HistoryStepsWithLeaveChecksAndDropDownLists()
        {
            NavigatorStack nav = new NavigatorStack();
            Page a = new Page("A"), b = new Page("B"), c = new Page("C");
            nav.AddTarget(a);
            nav.AddTarget(b);
            nav.AddTarget(c);
            // Visiting A again puts it on top. Current is A, and the backward list, newest first,
            // holds C and B but not the first A.
            nav.AddTarget(a);
            Assert.Same(a, nav.Current);
            Assert.Equal(new[] { "Seite C", "Seite B" }, nav.FullBackwardList());

            FavNavAgent fn = new FavNavAgent();
            ToolStripSplitButton back = new ToolStripSplitButton(), forward = new ToolStripSplitButton();
            fn.Navigator = nav;
            fn.Initialize(back, forward, new ToolStripDropDownButton(), new TreeView());
            new ToolStrip(back, forward).PerformLayout();

            back.ShowDropDown();
            // The back drop-down hosts a ListBox holding the same entries as FullBackwardList.
            ListBox list = (ListBox)((ToolStripControlHost)back.DropDownItems[0]).Control;
            Assert.Equal(new object[] { "Seite C", "Seite B" }, list.Items.Cast<object>());
            list.SelectedIndex = 1;
            // Selecting index 1 (B) and running the private OnListClick of the backward handler
            // jumps two steps back at once, which enables forward.
            Reflect.Call(typeof(FavNavAgent).GetField("backward", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(fn), "OnListClick", list, EventArgs.Empty);
            Assert.Same(b, nav.Current);
            Assert.True(forward.Enabled);

            // While B refuses to leave, the forward click leaves Current unchanged. Once leaving
            // is allowed, it moves to C, leaving only A ahead.
            b.Leave = false;
            forward.PerformButtonClick();
            Assert.Same(b, nav.Current);
            b.Leave = true;
            forward.PerformButtonClick();
            Assert.Same(c, nav.Current);
            Assert.Equal(new[] { "Seite A" }, nav.FullForwardList());
            // Stepping to A empties the forward list, so the forward button becomes disabled.
            forward.PerformButtonClick();
            Assert.False(forward.Enabled);
        }

        [Fact]
        public void E3_FavouritesAreAddedFolderedSavedReadBackAndNavigated()
        {
            TreeView main = new TreeView();
            Page page = new Page("Bilanz");
            main.Nodes.Add(page);
            // FormFavourites adds the tree's selected node once NavigateTarget points at the tree.
            main.SelectedNode = page;

            FavoriteFolder inventar = new FavoriteFolder("Favoriten");
            FormFavourites form = new FormFavourites();
            form.FavoriteInventar = inventar;
            form.NavigateTarget = main;
            form.UpdateTarget();
            Button[] buttons = form.Controls.OfType<FlowLayoutPanel>().Single().Controls.OfType<Button>().ToArray();
            // Clicking the second button and then the first leaves one folder in the inventory,
            // holding one favourite for the selected page.
            buttons[1].PerformClick();
            buttons[0].PerformClick();

            FavoriteFolder folder = Assert.IsType<FavoriteFolder>(Assert.Single(inventar.Favourites));
            Assert.Equal("Bilanz", Assert.IsType<Favorite>(Assert.Single(folder.Favourites)).ID);

            // After the round trip the favourite holds only its ID. Validate, with the page as
            // resolver, links Target again, so NodeTitle becomes the page's FullName. Without a
            // target, NodeTitle falls back to the ID.
            FavoriteFolder loaded = RoundTrip(inventar);
            loaded.Validate(page);
            Favorite fav = (Favorite)((FavoriteFolder)loaded.Favourites[0]).Favourites[0];
            Assert.Same(page, fav.Target);
            Assert.Equal("Seite Bilanz", fav.NodeTitle);
            Assert.Equal("Bilanz", new Favorite { ID = "Bilanz" }.NodeTitle);

            FormFavourites form2 = new FormFavourites();
            form2.FavoriteInventar = loaded;
            INavigateTarget went = null;
            form2.NavigatedTo += t => went = t;
            // Nodes[0] is the inventory root, its child is the folder, and the folder's child is
            // the favourite.
            TreeNode favnode = form2.Controls.OfType<TreeView>().Single().Nodes[0].Nodes[0].Nodes[0];
            // A left click on the favourite navigates to its target, raises NavigatedTo with it,
            // and calls the page's NavigateTo once.
            Reflect.Call(form2, "OnNodeMouseClick", null, new TreeNodeMouseClickEventArgs(favnode, MouseButtons.Left, 1, 0, 0));
            Assert.Same(page, went);
            Assert.Equal(1, page.Entered);
        }

        [Fact]
        public void E4_FrameWindowTranslatesShowsDetailsNavigatesAndJoinsZoomAndStatus()
        {
            PagedFrameWindow w = new PagedFrameWindow();
            // The tool and menu texts come from the localized string table.
            Assert.Equal(Localized.Strings["Favourites.Text"], w.FavouritesTool.Text);
            Assert.Equal(Localized.Strings["HelpContents.Text"], w.HelpMenu.DropDownItems[0].Text);

            w.Commands = new CommandAgent();
            w.Favourites = new FavoriteFolder("Favoriten");
            w.Navigator = new NavigatorStack();
            // Zoom 200 is disabled while no zoomable details are set.
            Assert.False(w.toolZoomMenu.DropDownItems["toolZoom200"].Enabled);
            ZoomPanel details = new ZoomPanel();
            // After SetDetails, the details panel and the tree sit in different containers that
            // share one grandparent.
            w.SetDetails(false, details);
            Assert.NotSame(details.Parent, w.TreeView1.Parent);
            Assert.Same(details.Parent.Parent, w.TreeView1.Parent.Parent);

            w.Show();
            Page a = new Page("A"), b = new Page("B");
            w.TreeView1.Nodes.AddRange(new TreeNode[] { a, b });
            // Selecting A and then B records both in the navigator, so the backward tool returns
            // to A.
            w.TreeView1.SelectedNode = a;
            w.TreeView1.SelectedNode = b;
            Assert.Same(b, w.Navigator.Current);
            ToolStripContainer panels = (ToolStripContainer)w.Controls[0];
            ToolStrip tools = panels.TopToolStripPanel.Controls.OfType<ToolStrip>().Single(t => !(t is MenuStrip));
            ((ToolStripSplitButton)tools.Items["BackwardTool"]).PerformButtonClick();
            Assert.Same(a, w.Navigator.Current);

            w.toolZoomMenu.DropDownItems.Cast<ToolStripItem>().Single(i => i.Name == "toolZoom200").PerformClick();
            Assert.Equal(2F, details.Zoom);

            Status status = new Status();
            StatusMessages.RegisterProvider(status);
            status.Say("Rechne");
            Assert.Equal("Rechne", ((StatusStrip)panels.BottomToolStripPanel.Controls[0]).Items[0].Text);
            Exception fehler = null;
            // With cross-thread checks on, any direct touch of the strip from another thread would
            // throw. The test expects no exception, and after DoEvents runs the queued update the
            // strip shows "Fertig".
            Control.CheckForIllegalCrossThreadCalls = true;
            System.Threading.Thread rechner = new System.Threading.Thread(() => { try { status.Say("Fertig"); } catch (Exception e) { fehler = e; } });
            rechner.Start();
            rechner.Join();
            Control.CheckForIllegalCrossThreadCalls = false;
            Application.DoEvents();
            Assert.Null(fehler);
            Assert.Equal("Fertig", ((StatusStrip)panels.BottomToolStripPanel.Controls[0]).Items[0].Text);
            // Closing the window and clearing the strip registration keep the static status
            // routing from pointing at a closed form.
            w.Close();
            StatusMessages.RegisterStatusStrip(null, null);
        }

        [Fact]
        public void E5_ZoomAgentStepsPresetsTypedZoomAndNamedAreas()
        {
            ZoomAgent agent = new ZoomAgent();
            ToolStripSplitButton button = new ToolStripSplitButton();
            ToolStripMenuItem named = new ToolStripMenuItem();
            button.DropDownItems.Add(named);
            // The agent is wired to a split button, a text box for typed zoom, a submenu of named
            // areas and the panel. Zoom150 is bound on the shared static CommandAgent.Main.
            agent.ZoomButton = button;
            new ToolStrip(button).PerformLayout();
            agent.ZoomCustom = new ToolStripTextBox();
            agent.ZoomNamed = named;
            ZoomPanel target = new ZoomPanel();
            agent.ZoomTarget = target;
            ToolStripMenuItem zoom150 = new ToolStripMenuItem();
            CommandAgent.Main["Zoom150"].AddItem(zoom150);

            // Zoom150 and then ZoomIn2 give 3, double 1.5; the split button's own click then
            // returns to 1.5.
            zoom150.PerformClick();
            CommandAgent.Main["ZoomIn2"].Handler(null, EventArgs.Empty);
            Assert.Equal(3F, target.Zoom);
            button.PerformButtonClick();
            Assert.Equal(1.5F, target.Zoom);
            // The typed text is read as a percentage: "900 %" ends at 4 and "5" at 0.1, the limits
            // these asserts show.
            agent.ZoomCustom.Text = "900 %";
            Reflect.Call(agent, "toolZoomCustom_KeyDown", null, new KeyEventArgs(Keys.Return));
            Assert.Equal(4F, target.Zoom);
            agent.ZoomCustom.Text = "5";
            // under Mono the text box gets only the KeyUp of the Return
            Reflect.Call(agent.ZoomCustom, "OnKeyUp", new KeyEventArgs(Keys.Return));
            Assert.Equal(0.1F, target.Zoom);

            // Each pass arms OnDialog before running the command, so the save dialog is filled and
            // accepted. The empty name saves nothing, which leaves two areas.
            foreach (string name in new[] { "Bilanz", "GuV", "" })
            {
                OnDialog<ZoomSaveAs>(f => f.NameBox.Text = name);
                CommandAgent.Main["ZoomSaveAs"].Handler(null, EventArgs.Empty);
            }
            Assert.Equal(new[] { "Bilanz", "GuV" }, target.NamedAreas.Names);
            // The width of 3 comes from the panel's fixed CurrentArea rectangle 1,2,3,4.
            Assert.Equal(3F, target.NamedAreas.Areas[0].Width);

            // The organizer keeps only the names it is given. "guv" matches GuV ignoring case,
            // "Unbekannt" matches nothing, and Bilanz is removed.
            OnDialog<ZoomOrganize>(f => f.names = new[] { "guv", "Unbekannt" });
            CommandAgent.Main["ZoomOrganize"].Handler(null, EventArgs.Empty);
            Assert.Equal(new[] { "GuV" }, target.NamedAreas.Names);

            // Opening the drop-down fills the named submenu, and its one entry zooms to GuV.
            button.ShowDropDown();
            named.DropDownItems[0].PerformClick();
            Assert.Equal("GuV", target.WentTo);

            // With no target, the zoom commands are disabled.
            agent.ZoomTarget = null;
            Assert.False(zoom150.Enabled);
        }

        [Fact]
        public void E6_ColumnChooserAndRowFilterKeepUserSettingsSavedAsXml()
        {
            // The column with a null label is left out of the chooser and the filter, so each
            // lists two entries.
            ColumnCollection columns = new ColumnCollection(StringComparer.InvariantCultureIgnoreCase, new[] {
                new ColumnDefinition("name", "Name"), new ColumnDefinition("wert", "Wert"), new ColumnDefinition("intern", null) });
            LocalTabStrip strip = new LocalTabStrip();
            strip.AddColumns(columns);
            foreach (ColumnDefinition cd in columns)
                strip.AddFilterColumn(cd);
            strip.FilterVisible = true;
            UserSettings settings = new UserSettings { name = "Tabelle" };
            settings.checkedcolumns = new[] { "wert" };
            // Applying the settings checks index 1 for the stored key "wert".
            strip.Settings = settings;

            ToolStripDropDownButton chooser = (ToolStripDropDownButton)strip.Items[1];
            chooser.ShowDropDown();
            CheckedListBox list = (CheckedListBox)((ToolStripControlHost)chooser.DropDownItems[0]).Control;
            Assert.Equal(new object[] { "Name", "Wert" }, list.Items.Cast<object>());
            Assert.Equal(new[] { 1 }, list.CheckedIndices.Cast<int>());
            list.SetItemChecked(0, true);
            // Hiding the drop-down writes the checked keys back into the settings.
            chooser.HideDropDown();
            Assert.Equal(new[] { "name", "wert" }, settings.checkedcolumns);

            ToolStripDropDownButton filter = (ToolStripDropDownButton)strip.Items[2];
            filter.ShowDropDown();
            FilterControl fc = (FilterControl)((ToolStripControlHost)filter.DropDownItems[0]).Control;
            Assert.Equal(2, fc.columnsBox.Items.Count);
            // The filter column matches ignoring case: the box shows the label and the settings
            // store the key. An unknown column clears the filter.
            strip.Filter = new FilterContent { column = "WERT", content = "100" };
            Assert.Equal("Wert", fc.columnsBox.Text);
            filter.HideDropDown();
            Assert.Equal("wert", settings.Filter.column);
            strip.Filter = new FilterContent { column = "fehlt", content = "x" };
            Assert.Null(strip.Filter);

            UserTableSettings all = new UserTableSettings();
            all.SetItem(settings);
            // After the item is set twice and serialized, it is still found by its name ignoring
            // case; an unknown name returns null.
            all.SetItem(settings);
            UserSettings back = RoundTrip(all).GetItem("TABELLE");
            Assert.Equal(new[] { "name", "wert" }, back.checkedcolumns);
            Assert.Equal("100", back.Filter.content);
            Assert.Null(all.GetItem("andere"));
            Assert.Empty(new ColumnCollection(StringComparer.InvariantCultureIgnoreCase).ColumnsByName(new[] { "name" }));
        }
    }
}
