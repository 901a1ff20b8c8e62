/*
 * Main frame window with a navigation tree beside a detail panel, a menu strip, a tool strip with
 * history, favourites and zoom controls, and a status strip. The constructor builds the designer
 * controls, binds the zoom items to the shared command agent, registers the status items, and
 * fills the labels from the current culture, filling them again on each culture change. The host
 * then sets Commands, Navigator and Favourites, binding menu and tool items by command name and
 * handing the history buttons to a favourites agent. SetDetails swaps the page shown next to the
 * tree, and tree selections of navigable nodes go to the navigator.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Evdavik.Commands;
using Evdavik.GlobalRes;
using HistNav;
using DDT;
using Menu = Evdavik.Commands.Menu;

namespace PagedFrameC {
  public class PagedFrameWindow: Form {
    /// <summary>
    /// Set once through Navigator and used on every tree selection of a navigable node.
    /// </summary>
    private NavigatorStack m_Navigator;
    private FavoriteFolder m_Favorites;
		/// <summary>
		/// Exists only once Favourites is set; it receives the Backward, Forward and Favourites
		/// tool items.
		/// </summary>
		private FavNavAgent m_FavNav;
    protected internal StatusStrip StatusStrip1;
    internal ToolStripContainer ToolStripContainer1;
    internal ToolStripMenuItem FileNewMenu;
    internal ToolStripMenuItem FileOpenMenu;
    internal ToolStripMenuItem FileSaveMenu;
    internal ToolStripMenuItem FileSaveAsMenu;
    internal ToolStripSeparator Sep1;
    internal ToolStripMenuItem PrintPreviewMenu;
    internal ToolStripMenuItem PrintMenu;
    internal ToolStripSeparator Sep2;
    internal ToolStripMenuItem EditMenu;
    internal ToolStripMenuItem AboutMenu;
    internal ToolStrip MainToolStrip;
    internal ToolStripButton FileNewTool;
    internal ToolStripButton FileOpenTool;
    internal ToolStripButton FileSaveTool;
    internal ToolStripButton PrintTool;
    internal ToolStripButton PrintPreviewTool;
    internal ToolStripSeparator ToolSep1;
    internal ToolStripButton RefreshTool;
    internal ToolStripSplitButton BackwardTool;
    internal ToolStripSplitButton ForwardTool;
    private ToolStripMenuItem toolZoomIn2;
    private ToolStripMenuItem toolZoomOut2;
    private ToolStripSeparator toolStripSeparator8;
    private ToolStripMenuItem toolZoomPagewidth;
    private ToolStripMenuItem toolZoomWholePage;
    private ToolStripSeparator toolStripSeparator7;
    private ToolStripMenuItem toolZoom400;
    private ToolStripMenuItem toolZoom300;
    private ToolStripMenuItem toolZoom200;
    private ToolStripMenuItem toolZoom150;
    private ToolStripMenuItem toolZoom100;
    private ToolStripMenuItem toolZoom75;
    private ToolStripMenuItem toolZoom50;
    private ToolStripMenuItem toolZoom25;
    private ToolStripTextBox toolZoomCustom;
    internal ImageList ImageList1;
    public DragDropTreeView TreeView1;
    protected SplitContainer SplitContainer1;
    private ToolStripMenuItem HelpContents;
    private ToolStripMenuItem HelpIndex;
    private ToolStripMenuItem HelpSearch;
    private ToolStripMenuItem EditCopy;
    private ToolStripSeparator EditSep;
    private ToolStripMenuItem EditOptions;
    public MenuStrip MainMenuStrip;
    public ToolStripMenuItem HelpMenu;
    public ToolStripSplitButton toolZoomMenu;
    public ToolStripSeparator ToolSep2;
    public ToolStripSeparator HelpSep;
    public ToolStripMenuItem FileMenu;
    public ToolStripMenuItem ExitMenu;
    public ToolStripMenuItem PageSetupMenu;
    private ToolStripButton ExportExcelTool;
    public ToolStripDropDownButton FavouritesTool;
    /// <summary>
    /// Its target follows the detail control passed to SetDetails.
    /// </summary>
    private ZoomAgent zoom;

    public PagedFrameWindow() {
      // Must come first, because every field used below is created there.
      InitializeComponent();

      zoom = new ZoomAgent();     // sorgt für Management und Eventhandling Zoom
      zoom.ZoomButton = toolZoomMenu;
      zoom.ZoomCustom = toolZoomCustom;
      // the zoom items carry the names of the agent's commands: toolZoom200 runs "Zoom200";
      // they stay disabled until SetDetails hands the agent a zoom target
      foreach (ToolStripMenuItem mi in new ToolStripMenuItem[] { toolZoomIn2, toolZoomOut2, toolZoom400, toolZoom300, toolZoom200, toolZoom150, toolZoom100, toolZoom75, toolZoom50, toolZoom25 }) {
        // Bound to the shared CommandAgent.Main, not the agent set later through Commands. The
        // page-width and whole-page items are not in this list and get no command here.
        CommandAgent.Main[mi.Name.Substring(4)].AddItem(mi);
        mi.Enabled = false;
      }
      // The progress bar starts hidden; StatusMessages gets both items so that status text and
      // progress can be set from outside the window.
      ToolStripStatusLabel statuslabel = new ToolStripStatusLabel();
      ToolStripProgressBar statusbar = new ToolStripProgressBar();
      statusbar.Visible = false;
      StatusStrip1.Items.AddRange(new ToolStripItem[] { statuslabel, statusbar });
      Evdavik.BaseData.StatusMessages.RegisterStatusStrip(statuslabel, statusbar);

      // TranslateMenu is virtual, so an override runs here before the derived class's constructor
      // body. It can rely on its field initializers but not on anything that body sets.
      TranslateMenu(); // first call to set the menu strings
      // Dispose removes an equal new delegate, and that detaches this one because delegates
      // compare by target and method.
      Resources.ResourceCultureChanged += new EmptyEventHandler(TranslateMenu);

      // The MainMenuStrip field hides the Form property of the same name. The form only learns of
      // the menu through this explicit base assignment, which must come after InitializeComponent
      // has created the strip.
      base.MainMenuStrip = MainMenuStrip; // let the form-object know it has a mainmenu  
    }    
    
    /// <summary>
    /// Created in InitializeComponent and passed to ImageList1's constructor, which is why
    /// disposing it releases the image list.
    /// </summary>
    private IContainer components = null;

    /// <summary>
    /// components holds only ImageList1. The strips and panels are disposed through the form's
    /// Controls.
    /// </summary>
    protected override void Dispose(bool disposing) {
      if (disposing && components != null) {
        components.Dispose();
      }
      // Runs whether or not disposing is true, so the culture handler is detached on both paths.
      Resources.ResourceCultureChanged -= new EmptyEventHandler(TranslateMenu);
      base.Dispose(disposing);
    }

    /// <summary>
    /// ersetzt das darzustellende Control im Detail-Frame (Netscape-Style)
    /// Dieses sollte einen internen Mechanismus haben, um etwaige von ihm dargestellte Daten
    /// per Navigator zu laden und den Navigator auch selbst ansprechen.
    /// </summary>
    /// <param name="NavigationRight"></param>
    /// <param name="Details"></param>
    public void SetDetails(bool NavigationRight, Control Details) {
      // Controls.Clear removes without disposing, so the previous detail control stays alive and
      // belongs to the caller. Details must not be null. Both panels are already cleared by the
      // time setting Dock below would throw.
      SplitContainer1.Panel1.Controls.Clear();
      SplitContainer1.Panel2.Controls.Clear();
      // NavigationRight puts the tree in Panel2, on the right; otherwise the tree goes into
      // Panel1.
      if (NavigationRight) {
        SplitContainer1.Panel1.Controls.Add(Details);
        SplitContainer1.Panel2.Controls.Add(TreeView1);

        SplitContainer1.FixedPanel = FixedPanel.Panel2;
        // Example: with a width of 438, a tree of 220 and a splitter of 4 this gives 214, so
        // Panel2 keeps the tree's width. FixedPanel keeps that width when the window is resized.
        SplitContainer1.SplitterDistance = SplitContainer1.Width - TreeView1.Width - SplitContainer1.SplitterWidth;
      } else {
        SplitContainer1.Panel2.Controls.Add(Details);
        SplitContainer1.Panel1.Controls.Add(TreeView1);

        SplitContainer1.FixedPanel = FixedPanel.Panel1;
        // The splitter sits at the tree's current width, so the fixed Panel1 fits the tree.
        SplitContainer1.SplitterDistance = TreeView1.Width;
      }
      // Set once the control is in its panel; Fill makes it take the whole panel beside the tree.
      Details.Dock = DockStyle.Fill;
      // A control that is not IZoomable hands the agent a null target.
      zoom.ZoomTarget = Details as IZoomable;
    }

    /// <summary>
    /// Fires for clicks and also for code that sets SelectedNode, such as FormNode.NavigateTo and
    /// GotoNode, so both kinds of selection reach AddTarget.
    /// </summary>
    private void TreeView1_AfterSelect(object sender, TreeViewEventArgs e) {
      // Navigator must be set before the user selects a navigable node. While it is unset, this
      // throws a NullReferenceException.
      if (e.Node is INavigateTarget)
        Navigator.AddTarget((e.Node as INavigateTarget));

    }

    /// <summary>
    /// the Navigator to hold and popup the history data
    /// </summary>
    public NavigatorStack Navigator {
      get { return m_Navigator; }
      set {
        // Only a non-null navigator locks the property. Assigning null leaves it open for a later
        // set.
        if (m_Navigator != null)
          throw new InvalidOperationException("Can set Navigator only once");
        m_Navigator = value;
        // Favourites may be set first; its agent then receives the navigator here, so the two
        // properties can be set in either order.
        if (m_FavNav != null) m_FavNav.Navigator = value;
      }
    }
    public FavoriteFolder Favourites {
      get { return m_Favorites; }
      set {
        if (m_Favorites != null)
          throw new InvalidOperationException("Can set Navigator only once");
        m_Favorites = value;
				// Only this setter creates the agent, so without Favourites the history split
				// buttons and the favourites drop-down get no agent.
				m_FavNav = new FavNavAgent ();
				// The agent takes the navigator as it is at this moment; a navigator assigned
				// later is passed on by the Navigator setter.
				m_FavNav.Navigator = m_Navigator;
				m_FavNav.Initialize(BackwardTool, ForwardTool, FavouritesTool, TreeView1);
				// The folder goes to the agent after Initialize has given it the tool items.
				m_FavNav.SetFavourites(value);
      }
    }

    private CommandAgent m_Commands;
    public virtual CommandAgent Commands {
      get { return m_Commands; }
      set {
        if (m_Commands != null)
          throw new InvalidOperationException("cannot Set Commands more than once");
        // A null agent is accepted and wires nothing. Every command name below is looked up in the
        // agent. The menu entry and toolbar button of one command are bound to the same command.
        m_Commands = value;
        if (m_Commands != null) {
          m_Commands["FileNew"].AddItem(FileNewMenu);
          m_Commands["FileNew"].AddItem(FileNewTool);
          m_Commands["FileOpen"].AddItem(FileOpenMenu);
          m_Commands["FileOpen"].AddItem(FileOpenTool);
          m_Commands["FileSave"].AddItem(FileSaveMenu);
          m_Commands["FileSave"].AddItem(FileSaveTool);
          m_Commands["FileSaveAs"].AddItem(FileSaveAsMenu);
          m_Commands["FilePrint"].AddItem(PrintMenu);
          m_Commands["FilePrint"].AddItem(PrintTool);
          m_Commands["FilePrintPreview"].AddItem(PrintPreviewMenu);
          m_Commands["FilePrintPreview"].AddItem(PrintPreviewTool);
          m_Commands["FilePageSetup"].AddItem(PageSetupMenu);
          m_Commands["FileExit"].AddItem(ExitMenu);

          m_Commands["Refresh"].AddItem(RefreshTool);
          // The same split buttons are also handed to the favourites agent in the Favourites
          // setter.
          m_Commands["Backward"].AddItem(BackwardTool);
          m_Commands["Forward"].AddItem(ForwardTool);
          m_Commands["HelpAbout"].AddItem(AboutMenu);
          m_Commands["HelpContents"].AddItem(HelpContents);
          m_Commands["HelpIndex"].AddItem(HelpIndex);
          m_Commands["HelpSearch"].AddItem(HelpSearch);
          m_Commands["EditCopy"].AddItem(EditCopy);
          m_Commands["EditOptions"].AddItem(EditOptions);
          m_Commands["ExcelExport"].AddItem(ExportExcelTool);
        }
      }
    }
    /// <summary>
    /// Set by ReplaceMenu and never cleared here; from then on TranslateMenu stops labelling the
    /// designer menu items.
    /// </summary>
    private bool m_Replaced;
    public virtual void TranslateMenu() { // actually fills in the GUI labels
      // Each label comes from the current localized strings by key; this runs once in the
      // constructor and again on every culture change.
      LocalizedStrings r = Localized.Strings;

      FileNewTool.ToolTipText = r["FileNewButton.ToolTipText"];
      FileOpenTool.ToolTipText = r["FileOpenButton.ToolTipText"];
      FileSaveTool.ToolTipText = r["FileSaveButton.ToolTipText"];
      PrintTool.ToolTipText = r["FilePrintButton.ToolTipText"];

      FileNewTool.Text = r["FileNewButton.Text"];
      FileOpenTool.Text = r["FileOpenButton.Text"];
      FileSaveTool.Text = r["FileSaveButton.Text"];
      PrintTool.Text = r["FilePrintButton.Text"];

      RefreshTool.Text = r["Refresh.Text"];
      PrintPreviewTool.Text = r["PrintPreview.Text"];
      BackwardTool.Text = r["Backward.Text"];
      ForwardTool.Text = r["Forward.Text"];
      PrintTool.ToolTipText = r["FilePrintButton.ToolTipText"];
      RefreshTool.ToolTipText = r["Refresh.ToolTipText"];
      PrintPreviewTool.ToolTipText = r["PrintPreview.ToolTipText"];
      BackwardTool.ToolTipText = r["Backward.ToolTipText"];
      ForwardTool.ToolTipText = r["Forward.ToolTipText"];
      FavouritesTool.ToolTipText = r["Favourites.ToolTipText"];
      ExportExcelTool.ToolTipText = r["ExportExcel.ToolTipText"];
      toolZoomMenu.ToolTipText = r["ZoomMenu.ToolTipText"];

      FavouritesTool.Text = r["Favourites.Text"];
      ExportExcelTool.Text = r["ExportExcel.Text"];
      toolZoomMenu.Text = r["ZoomMenu.Text"];

      // After ReplaceMenu the designer menu items are no longer in the strip, so their labels are
      // left alone. The replacement items get no labels from here, and toolbar labels are always
      // refreshed.
      if (m_Replaced)
        return;

      HelpContents.Text = r["HelpContents.Text"];
      HelpIndex.Text = r["HelpIndex.Text"];
      HelpSearch.Text = r["HelpSearch.Text"];  // Suchen
      FileNewMenu.Text = r["FileNew.Text"];
      FileOpenMenu.Text = r["FileOpen.Text"];
      FileSaveMenu.Text = r["FileSave.Text"];
      FileSaveAsMenu.Text = r["FileSaveAs.Text"];
      AboutMenu.Text = r["HelpAbout.Text"];
      EditCopy.Text = r["BearbeitenKopieren.Text"];
      EditOptions.Text = r["BearbeitenOptions.Text"];
    }

    /// <summary>
    /// Does nothing here; derived windows can override it.
    /// </summary>
    public virtual void SaveSettings() {

    }
    public void ReplaceMenu(Menu menu, CommandAgent agent) {
      // Items.Clear removes the designer menus without disposing them, and the fields still refer
      // to them.
      MainMenuStrip.Items.Clear();
      // A menu without children leaves the strip empty; menu itself must not be null.
      if (menu.childs != null) {
        foreach (Menu m in menu.childs)
          MainMenuStrip.Items.Add(m.CreateMenuItem(agent));
      }
      // Set only after the new items are added. From now on culture changes skip the detached
      // designer items. This method does not call TranslateMenu itself.
      m_Replaced = true;
    }
    /// <summary>
    /// Designer layout: a tool strip container fills the form and holds the menu strip and tool
    /// strip on top, the status strip at the bottom, and in its content panel the split container
    /// with the tree in Panel1 at 220 pixels. The German labels set here are defaults that
    /// TranslateMenu overwrites for the items it covers, and the button images come from the form's
    /// resources.
    /// </summary>
    private void InitializeComponent() {
      components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PagedFrameWindow));
      StatusStrip1 = new StatusStrip();
      ToolStripContainer1 = new ToolStripContainer();
      SplitContainer1 = new SplitContainer();
      TreeView1 = new DragDropTreeView();
      MainMenuStrip = new MenuStrip();
      FileMenu = new ToolStripMenuItem();
      FileNewMenu = new ToolStripMenuItem();
      FileOpenMenu = new ToolStripMenuItem();
      FileSaveMenu = new ToolStripMenuItem();
      FileSaveAsMenu = new ToolStripMenuItem();
      Sep1 = new ToolStripSeparator();
      PageSetupMenu = new ToolStripMenuItem();
      PrintPreviewMenu = new ToolStripMenuItem();
      PrintMenu = new ToolStripMenuItem();
      Sep2 = new ToolStripSeparator();
      ExitMenu = new ToolStripMenuItem();
      EditMenu = new ToolStripMenuItem();
      EditCopy = new ToolStripMenuItem();
      EditSep = new ToolStripSeparator();
      EditOptions = new ToolStripMenuItem();
      HelpMenu = new ToolStripMenuItem();
      HelpContents = new ToolStripMenuItem();
      HelpIndex = new ToolStripMenuItem();
      HelpSearch = new ToolStripMenuItem();
      HelpSep = new ToolStripSeparator();
      AboutMenu = new ToolStripMenuItem();
      MainToolStrip = new ToolStrip();
      FileNewTool = new ToolStripButton();
      FileOpenTool = new ToolStripButton();
      FileSaveTool = new ToolStripButton();
      PrintTool = new ToolStripButton();
      PrintPreviewTool = new ToolStripButton();
      ToolSep1 = new ToolStripSeparator();
      RefreshTool = new ToolStripButton();
      BackwardTool = new ToolStripSplitButton();
      ForwardTool = new ToolStripSplitButton();
      FavouritesTool = new ToolStripDropDownButton();
      ToolSep2 = new ToolStripSeparator();
      toolZoomMenu = new ToolStripSplitButton();
      toolZoomIn2 = new ToolStripMenuItem();
      toolZoomOut2 = new ToolStripMenuItem();
      toolStripSeparator8 = new ToolStripSeparator();
      toolZoomPagewidth = new ToolStripMenuItem();
      toolZoomWholePage = new ToolStripMenuItem();
      toolStripSeparator7 = new ToolStripSeparator();
      toolZoom400 = new ToolStripMenuItem();
      toolZoom300 = new ToolStripMenuItem();
      toolZoom200 = new ToolStripMenuItem();
      toolZoom150 = new ToolStripMenuItem();
      toolZoom100 = new ToolStripMenuItem();
      toolZoom75 = new ToolStripMenuItem();
      toolZoom50 = new ToolStripMenuItem();
      toolZoom25 = new ToolStripMenuItem();
      toolZoomCustom = new ToolStripTextBox();
      ExportExcelTool = new ToolStripButton();
      ImageList1 = new ImageList(components);
      ToolStripContainer1.BottomToolStripPanel.SuspendLayout();
      ToolStripContainer1.ContentPanel.SuspendLayout();
      ToolStripContainer1.TopToolStripPanel.SuspendLayout();
      ToolStripContainer1.SuspendLayout();
      SplitContainer1.Panel1.SuspendLayout();
      SplitContainer1.SuspendLayout();
      MainMenuStrip.SuspendLayout();
      MainToolStrip.SuspendLayout();
      SuspendLayout();
      // 
      // StatusStrip1
      // 
      StatusStrip1.Dock = DockStyle.None;
      StatusStrip1.Location = new System.Drawing.Point(0, 0);
      StatusStrip1.Name = "StatusStrip1";
      StatusStrip1.Size = new System.Drawing.Size(438, 22);
      StatusStrip1.TabIndex = 2;
      StatusStrip1.Text = "StatusStrip1";
      // 
      // ToolStripContainer1.BottomToolStripPanel
      // 
      ToolStripContainer1.BottomToolStripPanel.Controls.Add(StatusStrip1);
      // 
      // ToolStripContainer1.ContentPanel
      // 
      ToolStripContainer1.ContentPanel.Controls.Add(SplitContainer1);
      ToolStripContainer1.ContentPanel.Size = new System.Drawing.Size(438, 193);
      ToolStripContainer1.Dock = DockStyle.Fill;
      ToolStripContainer1.Location = new System.Drawing.Point(0, 0);
      ToolStripContainer1.Name = "ToolStripContainer1";
      ToolStripContainer1.Size = new System.Drawing.Size(438, 264);
      ToolStripContainer1.TabIndex = 3;
      ToolStripContainer1.Text = "ToolStripContainer1";
      // 
      // ToolStripContainer1.TopToolStripPanel
      // 
      ToolStripContainer1.TopToolStripPanel.Controls.Add(MainMenuStrip);
      ToolStripContainer1.TopToolStripPanel.Controls.Add(MainToolStrip);
      // Mono sizes the panel for one row of strips; it must hold the menu and the tool bar row.
      ToolStripContainer1.TopToolStripPanel.MinimumSize = new System.Drawing.Size(0, 49);
      // 
      // SplitContainer1
      // 
      SplitContainer1.Dock = DockStyle.Fill;
      SplitContainer1.FixedPanel = FixedPanel.Panel1;
      SplitContainer1.Location = new System.Drawing.Point(0, 0);
      SplitContainer1.Name = "SplitContainer1";
      // 
      // SplitContainer1.Panel1
      // 
      SplitContainer1.Panel1.Controls.Add(TreeView1);
      SplitContainer1.Size = new System.Drawing.Size(438, 193);
      SplitContainer1.SplitterDistance = 220;
      SplitContainer1.TabIndex = 0;
      // 
      // TreeView1
      // 
      TreeView1.Dock = DockStyle.Fill;
      TreeView1.HideSelection = false;
      TreeView1.Location = new System.Drawing.Point(0, 0);
      TreeView1.Name = "TreeView1";
      TreeView1.Size = new System.Drawing.Size(220, 193);
      TreeView1.TabIndex = 0;
      TreeView1.AfterSelect += new TreeViewEventHandler(TreeView1_AfterSelect);
      // 
      // MainMenuStrip
      // 
      MainMenuStrip.Dock = DockStyle.None;
      MainMenuStrip.Items.AddRange(new ToolStripItem[] { FileMenu, EditMenu, HelpMenu });
      MainMenuStrip.Location = new System.Drawing.Point(0, 0);
      MainMenuStrip.Name = "MainMenuStrip";
      MainMenuStrip.Size = new System.Drawing.Size(438, 24);
      MainMenuStrip.TabIndex = 0;
      MainMenuStrip.Text = "MenuStrip1";
      // 
      // FileMenu
      // 
      FileMenu.DropDownItems.AddRange(new ToolStripItem[] { FileNewMenu, FileOpenMenu, FileSaveMenu, FileSaveAsMenu, Sep1, PageSetupMenu, PrintPreviewMenu, PrintMenu, Sep2, ExitMenu });
      FileMenu.Name = "FileMenu";
      FileMenu.Size = new System.Drawing.Size(46, 20);
      FileMenu.Text = "Datei";
      // 
      // FileNewMenu
      // 
      FileNewMenu.Name = "FileNewMenu";
      FileNewMenu.Size = new System.Drawing.Size(157, 22);
      FileNewMenu.Text = "Neu";
      // 
      // FileOpenMenu
      // 
      FileOpenMenu.Name = "FileOpenMenu";
      FileOpenMenu.Size = new System.Drawing.Size(157, 22);
      FileOpenMenu.Text = "Öffnen";
      // 
      // FileSaveMenu
      // 
      FileSaveMenu.Name = "FileSaveMenu";
      FileSaveMenu.Size = new System.Drawing.Size(157, 22);
      FileSaveMenu.Text = "Speichern";
      // 
      // FileSaveAsMenu
      // 
      FileSaveAsMenu.Name = "FileSaveAsMenu";
      FileSaveAsMenu.Size = new System.Drawing.Size(157, 22);
      FileSaveAsMenu.Text = "Speichern unter";
      // 
      // Sep1
      // 
      Sep1.Name = "Sep1";
      Sep1.Size = new System.Drawing.Size(154, 6);
      // 
      // PageSetupMenu
      // 
      PageSetupMenu.Name = "PageSetupMenu";
      PageSetupMenu.Size = new System.Drawing.Size(157, 22);
      PageSetupMenu.Text = "Seite einrichten";
      // 
      // PrintPreviewMenu
      // 
      PrintPreviewMenu.Name = "PrintPreviewMenu";
      PrintPreviewMenu.Size = new System.Drawing.Size(157, 22);
      PrintPreviewMenu.Text = "Druckvorschau";
      // 
      // PrintMenu
      // 
      PrintMenu.Name = "PrintMenu";
      PrintMenu.Size = new System.Drawing.Size(157, 22);
      PrintMenu.Text = "Drucken";
      // 
      // Sep2
      // 
      Sep2.Name = "Sep2";
      Sep2.Size = new System.Drawing.Size(154, 6);
      // 
      // ExitMenu
      // 
      ExitMenu.Name = "ExitMenu";
      ExitMenu.Size = new System.Drawing.Size(157, 22);
      ExitMenu.Text = "Beenden";
      // 
      // EditMenu
      // 
      EditMenu.DropDownItems.AddRange(new ToolStripItem[] { EditCopy, EditSep, EditOptions });
      EditMenu.Name = "EditMenu";
      EditMenu.Size = new System.Drawing.Size(75, 20);
      EditMenu.Text = "Bearbeiten";
      // 
      // EditCopy
      // 
      EditCopy.Name = "EditCopy";
      EditCopy.Size = new System.Drawing.Size(145, 22);
      EditCopy.Text = "Kopieren";
      // 
      // EditSep
      // 
      EditSep.Name = "EditSep";
      EditSep.Size = new System.Drawing.Size(142, 6);
      // 
      // EditOptions
      // 
      EditOptions.Name = "EditOptions";
      EditOptions.Size = new System.Drawing.Size(145, 22);
      EditOptions.Text = "Einstellungen";
      // 
      // HelpMenu
      // 
      HelpMenu.DropDownItems.AddRange(new ToolStripItem[] { HelpContents, HelpIndex, HelpSearch, HelpSep, AboutMenu });
      HelpMenu.Name = "HelpMenu";
      HelpMenu.Size = new System.Drawing.Size(44, 20);
      HelpMenu.Text = "Hilfe";
      // 
      // HelpContents
      // 
      HelpContents.Name = "HelpContents";
      HelpContents.Size = new System.Drawing.Size(113, 22);
      HelpContents.Text = "Inhalt";
      // 
      // HelpIndex
      // 
      HelpIndex.Name = "HelpIndex";
      HelpIndex.Size = new System.Drawing.Size(113, 22);
      HelpIndex.Text = "Index";
      // 
      // HelpSearch
      // 
      HelpSearch.Name = "HelpSearch";
      HelpSearch.Size = new System.Drawing.Size(113, 22);
      HelpSearch.Text = "Suchen";
      // 
      // HelpSep
      // 
      HelpSep.Name = "HelpSep";
      HelpSep.Size = new System.Drawing.Size(110, 6);
      // 
      // AboutMenu
      // 
      AboutMenu.Name = "AboutMenu";
      AboutMenu.Size = new System.Drawing.Size(113, 22);
      AboutMenu.Text = "Über..";
      // 
      // MainToolStrip
      // 
      MainToolStrip.Dock = DockStyle.None;
      MainToolStrip.GripStyle = ToolStripGripStyle.Hidden;
      MainToolStrip.Items.AddRange(new ToolStripItem[] { FileNewTool, FileOpenTool, FileSaveTool, PrintTool, PrintPreviewTool, ToolSep1, RefreshTool, BackwardTool, ForwardTool, FavouritesTool, ToolSep2, toolZoomMenu, ExportExcelTool });
      MainToolStrip.Location = new System.Drawing.Point(0, 24);
      MainToolStrip.Name = "MainToolStrip";
      MainToolStrip.Size = new System.Drawing.Size(438, 25);
      MainToolStrip.Stretch = true;
      MainToolStrip.TabIndex = 1;
      // 
      // FileNewTool
      // 
      FileNewTool.DisplayStyle = ToolStripItemDisplayStyle.Image;
      FileNewTool.Image = (Image)resources.GetObject("FileNewTool.Image");
      FileNewTool.ImageTransparentColor = System.Drawing.Color.Magenta;
      FileNewTool.Name = "FileNewTool";
      FileNewTool.Size = new System.Drawing.Size(23, 22);
      FileNewTool.Text = "ToolStripButton1";
      FileNewTool.ToolTipText = "Neue Datei";
      // 
      // FileOpenTool
      // 
      FileOpenTool.DisplayStyle = ToolStripItemDisplayStyle.Image;
      FileOpenTool.Image = (Image)resources.GetObject("FileOpenTool.Image");
      FileOpenTool.ImageTransparentColor = System.Drawing.Color.Magenta;
      FileOpenTool.Name = "FileOpenTool";
      FileOpenTool.Size = new System.Drawing.Size(23, 22);
      FileOpenTool.Text = "ToolStripButton2";
      FileOpenTool.ToolTipText = "Datei Öffnen";
      // 
      // FileSaveTool
      // 
      FileSaveTool.DisplayStyle = ToolStripItemDisplayStyle.Image;
      FileSaveTool.Image = (Image)resources.GetObject("FileSaveTool.Image");
      FileSaveTool.ImageTransparentColor = System.Drawing.Color.Magenta;
      FileSaveTool.Name = "FileSaveTool";
      FileSaveTool.Size = new System.Drawing.Size(23, 22);
      FileSaveTool.Text = "ToolStripButton3";
      FileSaveTool.ToolTipText = "Speichern";
      // 
      // PrintTool
      // 
      PrintTool.DisplayStyle = ToolStripItemDisplayStyle.Image;
      PrintTool.Image = (Image)resources.GetObject("PrintTool.Image");
      PrintTool.ImageScaling = ToolStripItemImageScaling.None;
      PrintTool.ImageTransparentColor = System.Drawing.Color.Magenta;
      PrintTool.Name = "PrintTool";
      PrintTool.Size = new System.Drawing.Size(23, 22);
      PrintTool.Text = "ToolStripButton4";
      PrintTool.ToolTipText = "Drucken";
      // 
      // PrintPreviewTool
      // 
      PrintPreviewTool.DisplayStyle = ToolStripItemDisplayStyle.Image;
      PrintPreviewTool.Image = (Image)resources.GetObject("PrintPreviewTool.Image");
      PrintPreviewTool.ImageTransparentColor = System.Drawing.Color.Magenta;
      PrintPreviewTool.Name = "PrintPreviewTool";
      PrintPreviewTool.Size = new System.Drawing.Size(23, 22);
      PrintPreviewTool.Text = "ToolStripButton7";
      PrintPreviewTool.ToolTipText = "Seitenansicht";
      // 
      // ToolSep1
      // 
      ToolSep1.Name = "ToolSep1";
      ToolSep1.Size = new System.Drawing.Size(6, 25);
      // 
      // RefreshTool
      // 
      RefreshTool.DisplayStyle = ToolStripItemDisplayStyle.Image;
      RefreshTool.Image = (Image)resources.GetObject("RefreshTool.Image");
      RefreshTool.ImageTransparentColor = System.Drawing.Color.Magenta;
      RefreshTool.Name = "RefreshTool";
      RefreshTool.Size = new System.Drawing.Size(23, 22);
      RefreshTool.Text = "ToolStripButton6";
      RefreshTool.ToolTipText = "Ansicht Aktualisieren";
      // 
      // BackwardTool
      // 
      BackwardTool.DisplayStyle = ToolStripItemDisplayStyle.Image;
      BackwardTool.Image = (Image)resources.GetObject("BackwardTool.Image");
      BackwardTool.ImageScaling = ToolStripItemImageScaling.None;
      BackwardTool.ImageTransparentColor = System.Drawing.Color.Magenta;
      BackwardTool.Name = "BackwardTool";
      BackwardTool.Size = new System.Drawing.Size(32, 22);
      BackwardTool.Text = "ToolStripSplitButton1";
      BackwardTool.ToolTipText = "Zurück";
      // 
      // ForwardTool
      // 
      ForwardTool.DisplayStyle = ToolStripItemDisplayStyle.Image;
      ForwardTool.Image = (Image)resources.GetObject("ForwardTool.Image");
      ForwardTool.ImageScaling = ToolStripItemImageScaling.None;
      ForwardTool.ImageTransparentColor = System.Drawing.Color.Magenta;
      ForwardTool.Name = "ForwardTool";
      ForwardTool.Size = new System.Drawing.Size(32, 22);
      ForwardTool.Text = "ToolStripSplitButton2";
      ForwardTool.ToolTipText = "Vor";
      // 
      // FavouritesTool
      // 
      FavouritesTool.DisplayStyle = ToolStripItemDisplayStyle.Image;
      FavouritesTool.Image = (Image)resources.GetObject("FavouritesTool.Image");
      FavouritesTool.ImageScaling = ToolStripItemImageScaling.None;
      FavouritesTool.ImageTransparentColor = System.Drawing.Color.Magenta;
      FavouritesTool.Name = "FavouritesTool";
      FavouritesTool.Size = new System.Drawing.Size(29, 22);
      FavouritesTool.Text = "ToolStripSplitButton3";
      FavouritesTool.ToolTipText = "Lesezeichen";
      // 
      // ToolSep2
      // 
      ToolSep2.Name = "ToolSep2";
      ToolSep2.Size = new System.Drawing.Size(6, 25);
      // 
      // toolZoomMenu
      // 
      toolZoomMenu.DisplayStyle = ToolStripItemDisplayStyle.Image;
      toolZoomMenu.DropDownItems.AddRange(new ToolStripItem[] { toolZoomIn2, toolZoomOut2, toolStripSeparator8, toolZoomPagewidth, toolZoomWholePage, toolStripSeparator7, toolZoom400, toolZoom300, toolZoom200, toolZoom150, toolZoom100, toolZoom75, toolZoom50, toolZoom25, toolZoomCustom });
      toolZoomMenu.Image = (Image)resources.GetObject("toolZoomMenu.Image");
      toolZoomMenu.ImageTransparentColor = System.Drawing.Color.Magenta;
      toolZoomMenu.Name = "toolZoomMenu";
      toolZoomMenu.Size = new System.Drawing.Size(32, 22);
      toolZoomMenu.Text = "toolStripSplitButton1";
      toolZoomMenu.ToolTipText = "Zoom";
      // 
      // toolZoomIn2
      // 
      toolZoomIn2.Name = "toolZoomIn2";
      toolZoomIn2.Size = new System.Drawing.Size(160, 22);
      toolZoomIn2.Text = "Zoom-In x 2";
      // 
      // toolZoomOut2
      // 
      toolZoomOut2.Name = "toolZoomOut2";
      toolZoomOut2.Size = new System.Drawing.Size(160, 22);
      toolZoomOut2.Text = "Zoom-Out x 2";
      // 
      // toolStripSeparator8
      // 
      toolStripSeparator8.Name = "toolStripSeparator8";
      toolStripSeparator8.Size = new System.Drawing.Size(157, 6);
      // 
      // toolZoomPagewidth
      // 
      toolZoomPagewidth.Name = "toolZoomPagewidth";
      toolZoomPagewidth.Size = new System.Drawing.Size(160, 22);
      toolZoomPagewidth.Text = "Seitenbreite";
      // 
      // toolZoomWholePage
      // 
      toolZoomWholePage.Name = "toolZoomWholePage";
      toolZoomWholePage.Size = new System.Drawing.Size(160, 22);
      toolZoomWholePage.Text = "Ganze Seite";
      // 
      // toolStripSeparator7
      // 
      toolStripSeparator7.Name = "toolStripSeparator7";
      toolStripSeparator7.Size = new System.Drawing.Size(157, 6);
      // 
      // toolZoom400
      // 
      toolZoom400.Name = "toolZoom400";
      toolZoom400.Size = new System.Drawing.Size(160, 22);
      toolZoom400.Text = "400%";
      // 
      // toolZoom300
      // 
      toolZoom300.Name = "toolZoom300";
      toolZoom300.Size = new System.Drawing.Size(160, 22);
      toolZoom300.Text = "300%";
      // 
      // toolZoom200
      // 
      toolZoom200.Name = "toolZoom200";
      toolZoom200.Size = new System.Drawing.Size(160, 22);
      toolZoom200.Text = "200%";
      // 
      // toolZoom150
      // 
      toolZoom150.Name = "toolZoom150";
      toolZoom150.Size = new System.Drawing.Size(160, 22);
      toolZoom150.Text = "150%";
      // 
      // toolZoom100
      // 
      toolZoom100.Name = "toolZoom100";
      toolZoom100.Size = new System.Drawing.Size(160, 22);
      toolZoom100.Text = "100%";
      // 
      // toolZoom75
      // 
      toolZoom75.Name = "toolZoom75";
      toolZoom75.Size = new System.Drawing.Size(160, 22);
      toolZoom75.Text = "75%";
      // 
      // toolZoom50
      // 
      toolZoom50.Name = "toolZoom50";
      toolZoom50.Size = new System.Drawing.Size(160, 22);
      toolZoom50.Text = "50%";
      // 
      // toolZoom25
      // 
      toolZoom25.Name = "toolZoom25";
      toolZoom25.Size = new System.Drawing.Size(160, 22);
      toolZoom25.Text = "25%";
      // 
      // toolZoomCustom
      // 
      toolZoomCustom.Name = "toolZoomCustom";
      toolZoomCustom.Size = new System.Drawing.Size(100, 23);
      // 
      // ExportExcelTool
      // 
      ExportExcelTool.DisplayStyle = ToolStripItemDisplayStyle.Image;
      ExportExcelTool.Image = (Image)resources.GetObject("ExportExcelTool.Image");
      ExportExcelTool.ImageTransparentColor = System.Drawing.Color.Magenta;
      ExportExcelTool.Name = "ExportExcelTool";
      ExportExcelTool.Size = new System.Drawing.Size(23, 22);
      ExportExcelTool.Text = "Nach Excel Exportieren";
      // 
      // ImageList1
      // 
      ImageList1.ImageStream = (ImageListStreamer)resources.GetObject("ImageList1.ImageStream");
      ImageList1.TransparentColor = System.Drawing.Color.Transparent;
      ImageList1.Images.SetKeyName(0, "eins");
      ImageList1.Images.SetKeyName(1, "zwei");
      ImageList1.Images.SetKeyName(2, "drei");
      ImageList1.Images.SetKeyName(3, "vier");
      // 
      // PagedFrameWindow
      // 
      AutoScaleDimensions = new SizeF(6F, 13F);
      AutoScaleMode = AutoScaleMode.Font;
      ClientSize = new System.Drawing.Size(438, 264);
      Controls.Add(ToolStripContainer1);
      Name = "PagedFrameWindow";
      Text = "Form1";
      ToolStripContainer1.BottomToolStripPanel.ResumeLayout(false);
      ToolStripContainer1.BottomToolStripPanel.PerformLayout();
      ToolStripContainer1.ContentPanel.ResumeLayout(false);
      ToolStripContainer1.TopToolStripPanel.ResumeLayout(false);
      ToolStripContainer1.TopToolStripPanel.PerformLayout();
      ToolStripContainer1.ResumeLayout(false);
      ToolStripContainer1.PerformLayout();
      SplitContainer1.Panel1.ResumeLayout(false);
      SplitContainer1.ResumeLayout(false);
      MainMenuStrip.ResumeLayout(false);
      MainMenuStrip.PerformLayout();
      MainToolStrip.ResumeLayout(false);
      MainToolStrip.PerformLayout();
      ResumeLayout(false);

    }
  }
}
