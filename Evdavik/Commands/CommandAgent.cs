/*
 * Binds named commands to UI items, so one handler drives every menu entry, strip item or toolbar
 * button registered under the same name. The indexer creates a CommandDescription on first use.
 * SetCommand assigns its handler, and AddItem wraps each control in a CommandTool adapter that
 * wires the click event and mirrors Enabled, Visible and Checked. Handlers and items can come in
 * either order: setting Handler rewires all existing items, and AddItemTool attaches the current
 * handler. Parameterless handlers are wrapped so their exceptions reach CommandException before
 * being rethrown.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Evdavik.Commands.Properties;

namespace Evdavik.Commands
{
    public class CommandAgent
    {
        /// <summary>
        /// Keyed with the case-insensitive comparer set in the constructor, so "FileOpen" and
        /// "fileopen" name the same command.
        /// </summary>
        protected Dictionary<string, CommandDescription> m_cd;
        /// <summary>
        /// Gets every WrappedHandler that SetCommand creates; this class only adds entries, even
        /// when a command's handler is later replaced.
        /// </summary>
        protected List<WrappedHandler> m_handler;

        /// <summary>
        /// Created by the first read of Main and then reused.
        /// </summary>
        private static CommandAgent m_instance;

        public delegate void ExceptionHandler(CommandExceptionArgs args);
        /// <summary>
        /// A subscriber sets handled to true to stop the exception from being rethrown.
        /// </summary>
        public event ExceptionHandler CommandException;

        public class CommandExceptionArgs
        {
            public object sender;
            public Exception ex;
            public bool handled;
        }

        /// <summary>
        /// Returns false with no subscribers, so the caller rethrows. Otherwise all subscribers
        /// share one args object that starts with handled false, and the value left there after the
        /// last one runs is returned.
        /// </summary>
        protected bool OnCommandException(object sender, Exception ex)
        {
            if (CommandException == null)
                return false;

            CommandExceptionArgs args = new CommandExceptionArgs();
            args.ex = ex;
            args.handled = false;
            args.sender = sender;
            CommandException(args);

            return args.handled;
        }

        public CommandAgent()
        {
            m_cd = new Dictionary<string, CommandDescription>(StringComparer.InvariantCultureIgnoreCase);
            m_handler = new List<WrappedHandler>();
        }

        public delegate void EmptyHandler();

        /// <summary>
        /// Adapts a parameterless handler to EventHandler. The click sender goes to
        /// CommandException but is not passed to the handler itself.
        /// </summary>
        protected class WrappedHandler
        {
            EmptyHandler m_handler;
            CommandAgent m_agent;

            public WrappedHandler(EmptyHandler handler, CommandAgent agent)
            {
                m_handler = handler;
                m_agent = agent;
            }

            public void OnHandle(object sender, EventArgs e)
            {
                try
                {
                    m_handler();
                }
                catch (Exception ex)
                {
                    // A null agent, or a report that no subscriber marked handled, falls through
                    // to the rethrow.
                    if (m_agent != null)
                        if (m_agent.OnCommandException(sender, ex))
                            return;

                    throw ex;
                }
            }
        }

        /// <summary>
        /// Uses the indexer, so a command can get its handler before any item is added to it.
        /// </summary>
        public void SetCommand(string command, EventHandler e)
        {
            CommandDescription cd = this[command];

            cd.Handler = e;
        }
        public void SetCommand(string command, EventHandler e, int image)
        {
            CommandDescription cd = this[command];

            cd.Handler = e;
            cd.Image = image;
        }
        /// <summary>
        /// Each call builds a new wrapper, so the EventHandler given to the description is a new
        /// delegate every time.
        /// </summary>
        public void SetCommand(string command, EmptyHandler e)
        {
            WrappedHandler wd = new WrappedHandler(e, this);
            m_handler.Add(wd);

            SetCommand(command, new EventHandler(wd.OnHandle));
        }
        public void SetCommand(string command, EmptyHandler e, int image)
        {
            WrappedHandler wd = new WrappedHandler(e, this);
            m_handler.Add(wd);

            SetCommand(command, new EventHandler(wd.OnHandle), image);
        }

        /// <summary>
        /// Never returns null: an unknown name is added with no handler, so reading agent["X"]
        /// registers X as a side effect.
        /// </summary>
        public CommandDescription this[string command]
        {
            get
            {
                if (!m_cd.ContainsKey(command))
                    m_cd.Add(command, new CommandDescription(command, null));

                return m_cd[command];
            }
        }

        public static CommandAgent Main
        {
            get
            {
                if (m_instance == null)
                    m_instance = new CommandAgent();

                return m_instance;
            }
        }

        /// <summary>
        /// Adapter over one UI element. CommandDescription calls RemoveHandler with the old handler
        /// and then AddHandler with the new one whenever its handler changes.
        /// </summary>
        public abstract class CommandTool
        {
            public abstract bool Enabled { get; set; }
            public abstract bool Visible { get; set; }
            public abstract bool Checked { get; set; }

            protected internal abstract void AddHandler(EventHandler handler);
            protected internal abstract void RemoveHandler(EventHandler handler);
        }

        public class ToolStripItemTool : CommandTool
        {
            protected ToolStripItem m_item;

            public ToolStripItemTool(ToolStripItem item)
            {
                m_item = item;
            }

            public override bool Enabled
            {
                get { return m_item.Enabled; }
                set { m_item.Enabled = value; }
            }
            public override bool Visible
            {
                get { return m_item.Visible; }
                set { m_item.Visible = value; }
            }
            /// <summary>
            /// Menu items and buttons use their Checked flag. Any other strip item reports Pressed
            /// when read and ignores the value when set.
            /// </summary>
            public override bool Checked
            {
                get
                {
                    if (m_item is ToolStripMenuItem)
                        return ((ToolStripMenuItem)m_item).Checked;
                    if (m_item is ToolStripButton)
                        return ((ToolStripButton)m_item).Checked;
                    return m_item.Pressed;
                }
                set
                {
                    if (m_item is ToolStripMenuItem)
                        ((ToolStripMenuItem)m_item).Checked = value;
                    if (m_item is ToolStripButton)
                        ((ToolStripButton)m_item).Checked = value;
                }
            }

            /// <summary>
            /// A null handler leaves the item disabled, so a command with no handler shows greyed
            /// out.
            /// </summary>
            protected internal override void AddHandler(EventHandler handler)
            {
                m_item.Enabled = handler != null;

                if (handler != null)
                    m_item.Click += handler;
            }
            /// <summary>
            /// Always disables; a following AddHandler enables the item again if the new handler is
            /// non-null.
            /// </summary>
            protected internal override void RemoveHandler(EventHandler handler)
            {
                if (handler != null)
                    m_item.Click -= handler;

                m_item.Enabled = false;
            }
        }

        /// <summary>
        /// Wires ButtonClick instead of Click, so only the button part of the split button runs the
        /// command, not its drop-down arrow.
        /// </summary>
        public class ToolStripSplitButtonTool : ToolStripItemTool
        {
            public ToolStripSplitButtonTool(ToolStripItem item)
                : base(item)
            {
            }

            protected internal override void AddHandler(EventHandler handler)
            {
                m_item.Enabled = handler != null;

                if (handler != null)
                    (m_item as ToolStripSplitButton).ButtonClick += handler;
            }

            protected internal override void RemoveHandler(EventHandler handler)
            {
                if (handler != null)
                    (m_item as ToolStripSplitButton).ButtonClick -= handler;

                m_item.Enabled = false;
            }
        }

        public class MenuItemTool : CommandTool
        {
            protected MenuItem m_item;

            public MenuItemTool(MenuItem item)
            {
                m_item = item;
            }

            public override bool Enabled
            {
                get { return m_item.Enabled; }
                set { m_item.Enabled = value; }
            }
            public override bool Visible
            {
                get { return m_item.Visible; }
                set { m_item.Visible = value; }
            }
            public override bool Checked
            {
                get { return m_item.Checked; }
                set { m_item.Checked = value; }
            }

            protected internal override void AddHandler(EventHandler handler)
            {
                m_item.Enabled = handler != null;

                if (handler != null)
                    m_item.Click += handler;
            }
            protected internal override void RemoveHandler(EventHandler handler)
            {
                if (handler != null)
                    m_item.Click -= handler;

                m_item.Enabled = false;
            }
        }

        /// <summary>
        /// The toolbar reports clicks for all of its buttons, so this adapter subscribes to the
        /// toolbar and forwards only clicks on its own button. It stores the handler instead of
        /// subscribing it, and unlike the other adapters it leaves Enabled unchanged when the
        /// handler changes.
        /// </summary>
        public class ToolBarButtonTool : CommandTool
        {
            protected ToolBarButton m_item;
            protected ToolBar m_toolbar;
            private EventHandler m_handler;

            public ToolBarButtonTool(ToolBarButton item, ToolBar toolbar)
            {
                m_item = item;
                toolbar.ButtonClick += new ToolBarButtonClickEventHandler(OnButtonClick);
            }

            public override bool Enabled
            {
                get { return m_item.Enabled; }
                set { m_item.Enabled = value; }
            }
            public override bool Visible
            {
                get { return m_item.Visible; }
                set { m_item.Visible = value; }
            }
            public override bool Checked
            {
                get { return m_item.Pushed; }
                set { m_item.Pushed = value; }
            }

            protected internal override void AddHandler(EventHandler handler)
            {
                m_handler = handler;
            }
            protected internal override void RemoveHandler(EventHandler handler)
            {
                m_handler = null;
            }

            /// <summary>
            /// Passes the clicked button as sender with empty args, matching the EventHandler
            /// signature that the other adapters use.
            /// </summary>
            private void OnButtonClick(object sender, ToolBarButtonClickEventArgs e)
            {
                if (m_handler != null)
                    if (e.Button == m_item)
                        m_handler(e.Button, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Current state of one named command: its handler, an image index, the check state and
        /// every adapter showing it.
        /// </summary>
        public class CommandDescription
        {
            protected List<CommandTool> items;
            /// <summary>
            /// -1 means no image; this class only stores the index and reads it back.
            /// </summary>
            private int image;

            protected EventHandler m_handler;
            protected bool m_check;
            protected string m_name;
            /// <summary>
            /// Any object the caller wants kept with the description; Menu stores the
            /// LinkItemHandler whose OnClick is the handler.
            /// </summary>
            public object keep;

            public int Image
            {
                get { return image; }
                set { image = value; }
            }

            public CommandDescription(string name, EventHandler handler)
            {
                items = new List<CommandTool>(1);

                image = -1;
                m_check = false;
                m_name = name;
                m_handler = handler;
            }
            public CommandDescription(string name, EventHandler handler, int image)
                : this(name, handler)
            {
                this.image = image;
            }

            /// <summary>
            /// Same wiring as the strip adapters: ButtonClick for split buttons, Click for other
            /// items, and Enabled set by whether a handler exists.
            /// </summary>
            protected static void AddHandler(ToolStripItem item, EventHandler handler)
            {
                item.Enabled = handler != null;

                if (handler != null)
                {
                    if (item is ToolStripSplitButton)
                        (item as ToolStripSplitButton).ButtonClick += handler;
                    else
                        item.Click += handler;
                }
            }
            protected static void RemoveHandler(ToolStripItem item, EventHandler handler)
            {
                if (handler != null)
                {
                    if (item is ToolStripSplitButton)
                        (item as ToolStripSplitButton).ButtonClick -= handler;
                    else
                        item.Click -= handler;
                }

                item.Enabled = false;
            }

            /// <summary>
            /// Sets a stock image only when the item has none, chosen by command name, and gives
            /// menu items a Ctrl shortcut for a few names. For example, a ToolStripMenuItem under
            /// FileSave with no image gets saveHS and Ctrl+S. Other names get neither. The item is
            /// then wrapped in the adapter that matches its type.
            /// </summary>
            public void AddItem(ToolStripItem item)
            {
                if (item.Image == null)
                {
                    switch (m_name)
                    {
                        case "FileOpen": item.Image = Resources.openHS; break;
                        case "FileNew": item.Image = Resources.NewDocumentHS; break;
                        case "FileSave": item.Image = Resources.saveHS; break;
						case "FilePrint": item.Image = Resources.PrintHS; break;
						case "FilePrintPreview": item.Image = Resources.PrintPreviewHS; break;
						case "FilePageSetup": item.Image = Resources.PrintSetupHS; break;
						case "EditCopy": item.Image = Resources.CopyHS; break;
						case "EditPaste": item.Image = Resources.PasteHS; break;
						case "EditCut": item.Image = Resources.CutHS; break;
						case "EditNotes": item.Image = Resources.EditInformationHS; break;
						case "EditUndo": item.Image = Resources.Edit_UndoHS; break;
						case "EditRedo": item.Image = Resources.Edit_RedoHS; break;
						case "HelpContents": item.Image = Resources.Help; break;
                    }
                }
                if (item is ToolStripMenuItem)
                {
                    ToolStripMenuItem mi = item as ToolStripMenuItem;
                    switch (m_name)
                    {
                        case "FileOpen": mi.ShortcutKeyDisplayString = "Strg-O"; mi.ShortcutKeys = Keys.O | Keys.Control; break;
                        case "FileNew": mi.ShortcutKeyDisplayString = "Strg-N"; mi.ShortcutKeys = Keys.N | Keys.Control; break;
                        case "FileSave": mi.ShortcutKeyDisplayString = "Strg-S"; mi.ShortcutKeys = Keys.S | Keys.Control; break;
                        case "EditCopy": mi.ShortcutKeyDisplayString = "Strg-C"; mi.ShortcutKeys = Keys.C | Keys.Control; break;
                        case "EditCut": mi.ShortcutKeyDisplayString = "Strg-X"; mi.ShortcutKeys = Keys.X | Keys.Control; break;
                        case "EditPaste": mi.ShortcutKeyDisplayString = "Strg-V"; mi.ShortcutKeys = Keys.V | Keys.Control; break;
                        case "FilePrint": mi.ShortcutKeyDisplayString = "Strg-P"; mi.ShortcutKeys = Keys.P | Keys.Control; break;
                    }
                }

                if (item is ToolStripSplitButton)
                    AddItemTool(new ToolStripSplitButtonTool(item));
                else
                    AddItemTool(new ToolStripItemTool(item));
            }
            /// <summary>
            /// Wires the current handler before storing the tool, so an item added after SetCommand
            /// works at once and one added before stays disabled until a handler arrives.
            /// </summary>
            public void AddItemTool(CommandTool cmd)
            {
                cmd.AddHandler(m_handler);

                items.Add(cmd);
            }
            public void AddItem(MenuItem item)
            {
                AddItemTool(new MenuItemTool(item));
            }
            public void AddItem(ToolBarButton item, ToolBar toolbar)
            {
                AddItemTool(new ToolBarButtonTool(item, toolbar));
            }

            /// <summary>
            /// The old handler is removed from every tool before the new one is wired, so no item
            /// fires both. Setting null leaves the strip and menu items disabled.
            /// </summary>
            public EventHandler Handler
            {
                get { return m_handler; }
                set
                {
                    foreach (CommandTool cmd in items)
                        cmd.RemoveHandler(m_handler);

                    m_handler = value;

                    foreach (CommandTool cmd in items)
                        cmd.AddHandler(m_handler);
                }
            }
            /// <summary>
            /// Write-only broadcast. For strip and menu adapters a later Handler assignment resets
            /// Enabled by whether the handler is null.
            /// </summary>
            public bool Enabled
            {
                set
                {
                    foreach (CommandTool cmd in items)
                        cmd.Enabled = value;
                }
            }
            public bool Visible
            {
                set
                {
                    foreach (CommandTool cmd in items)
                        cmd.Visible = value;
                }
            }
            /// <summary>
            /// The value is remembered for reading back, but only tools present at the time of
            /// setting receive it; AddItemTool does not apply it.
            /// </summary>
            public bool Check
            {
                get { return m_check; }
                set
                {
                    m_check = value;
                    foreach (CommandTool cmd in items)
                        cmd.Checked = value;
                }
            }
        }
    }
}
