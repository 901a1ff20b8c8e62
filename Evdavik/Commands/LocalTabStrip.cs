/*
 * A tool strip with three image buttons: an options button that raises OptionsClick, a columns
 * button that opens a checked list, and a filter button that opens a filter drop-down. When
 * Settings is set, it holds the state both drop-downs share: each drop-down loads its values from
 * Settings when it opens and writes them back when it closes. When Settings is null, the
 * drop-downs keep only their own state. Columns are added only when they have a label, with the
 * label text shown and the column name as the value.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace Evdavik.Commands
{
  public class LocalTabStrip: ToolStrip
  {
    /// <summary>
    /// Raised with the options button as sender, not the strip.
    /// </summary>
    public event System.EventHandler OptionsClick;

    private ToolStripButton ButtonOptions;
    private ToolStripDropDownButton ButtonColumns;
    private ToolStripDropDownButton ButtonFilter;
    private DropDownCheckedListBox<string> m_columnsDropDown;
    private DropDownFilter m_filter;
    
    public LocalTabStrip()
    {
      BackColor = System.Drawing.Color.Transparent;
      this.GripStyle = ToolStripGripStyle.Hidden;
      this.Location = new System.Drawing.Point(0, 0);
      this.Name = "LocalTabStrip";
      this.Size = new System.Drawing.Size(200, 25);
      this.TabIndex = 1;
      this.Text = "ToolStrip1";

      this.ButtonOptions = new ToolStripButton();
      this.ButtonOptions.DisplayStyle = ToolStripItemDisplayStyle.Image;
      this.ButtonOptions.Image = global::Evdavik.Commands.Properties.Resources.services;
      this.ButtonOptions.ImageTransparentColor = System.Drawing.Color.Black;
      this.ButtonOptions.Name = "ButtonOptions";
      this.ButtonOptions.Size = new System.Drawing.Size(23, 22);
      this.ButtonOptions.Click += new System.EventHandler(this.ButtonOptions_Click);

      this.ButtonColumns = new ToolStripDropDownButton();
      this.ButtonColumns.DisplayStyle = ToolStripItemDisplayStyle.Image;
      this.ButtonColumns.Image = global::Evdavik.Commands.Properties.Resources.Table;
      this.ButtonColumns.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.ButtonColumns.Name = "ButtonTable";
      this.ButtonColumns.Size = new System.Drawing.Size(23, 22);
      this.ButtonColumns.Text = "ButtonTable";
      this.ButtonColumns.ToolTipText = "Spalten auswählen";

      this.ButtonFilter = new ToolStripDropDownButton();
      this.ButtonFilter.DisplayStyle = ToolStripItemDisplayStyle.Image;
      this.ButtonFilter.Image = global::Evdavik.Commands.Properties.Resources.Filter;
      this.ButtonFilter.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.ButtonFilter.Name = "ButtonFilter";
      this.ButtonFilter.Size = new System.Drawing.Size(23, 22);
      this.ButtonFilter.Text = "ButtonFilter";
      this.ButtonFilter.ToolTipText = "Zeilen filtern";

      this.Items.AddRange(new ToolStripItem[] { ButtonOptions, ButtonColumns, ButtonFilter });

      m_columnsDropDown = new DropDownCheckedListBox<string>();
      // The drop-downs are wired to their buttons, and their opening and closing events are hooked
      // so their state follows Settings.
      m_columnsDropDown.SetButton(ButtonColumns);
      m_columnsDropDown.DropDownOpening += OnColumnsOpening;
      m_columnsDropDown.DropDownClosed += OnColumnsClosed;

      m_filter = new DropDownFilter();
      m_filter.SetButton(ButtonFilter);
      m_filter.DropDownOpening += OnFilterOpening;
      m_filter.DropDownClosed += OnFilterClosed;

      // The filter button starts hidden, and callers must set FilterVisible to show it.
      FilterVisible = false;

    }

    /// <summary>
    /// Columns without a label are skipped, and the list is refreshed once after the loop, whereas
    /// AddColumn refreshes it after each column it adds.
    /// </summary>
    public void AddColumns(IEnumerable<ColumnDefinition> columns)
    {
      foreach (ColumnDefinition cd in columns)
      {
        if (cd.label != null)
          m_columnsDropDown.Add(cd.label.ToString(), cd.name);
      }
      m_columnsDropDown.UpdateClient();
    }

    public void AddColumn(ColumnDefinition cd)
    {
      if (cd.label != null)
      {
        m_columnsDropDown.Add(cd.label.ToString(), cd.name);
        m_columnsDropDown.UpdateClient();
      }
    }

    /// <summary>
    /// The filter drop-down takes the name first and the label text second, the reverse of the
    /// order used for the columns list.
    /// </summary>
    public void AddFilterColumn(ColumnDefinition cd)
    {
      if (cd.label != null)
      {
        m_filter.Add(cd.name, cd.label.ToString());
        m_filter.UpdateClient();
      }
    }

    /// <summary>
    /// Clears only the columns list; the filter entries stay as they are.
    /// </summary>
    public void ClearColumns()
    {
      m_columnsDropDown.List.Clear();
    }

    private void ButtonOptions_Click(object sender, System.EventArgs e)
    {
      // With no subscribers, the click does nothing.
      if (OptionsClick != null)
        OptionsClick(sender, e);
    }

    public bool OptionsVisible
    {
      get { return ButtonOptions.Visible; }
      set { ButtonOptions.Visible = value; }
    }

    public bool TableVisible
    {
      get { return ButtonColumns.Visible; }
      set { ButtonColumns.Visible = value; }
    }

    public bool FilterVisible
    {
      get { return ButtonFilter.Visible; }
      set { ButtonFilter.Visible = value; }
    }


    /// <summary>
    /// If this is null, opening and closing the drop-downs neither loads nor saves anything.
    /// </summary>
    public UserSettings Settings { get; set; }

    protected void OnColumnsOpening(object sender, System.EventArgs e)
    {
      if (Settings != null)
      {
        // Copies the stored names into a new list, so changes in the drop-down do not reach
        // Settings until it closes.
        m_columnsDropDown.CheckedItems = new List<string>(Settings.checkedcolumns);
      }
    }

    protected void OnColumnsClosed(object sender, System.EventArgs e)
    {
      if (Settings != null)
      {
        // Stores a snapshot array of the checked names taken at the moment of closing.
        Settings.checkedcolumns = m_columnsDropDown.CheckedItems.ToArray();
      }
    }

    protected void OnFilterOpening(object sender, System.EventArgs e)
    {
      if (Settings != null)
      {
        m_filter.Filter = Settings.Filter;
      }
    }

    protected void OnFilterClosed(object sender, System.EventArgs e)
    {
      if (Settings != null)
      {
        Settings.Filter = m_filter.Filter;
      }
    }

    /// <summary>
    /// Reads and writes the drop-down directly, without going through Settings.
    /// </summary>
    public FilterContent Filter
    {
      get { return m_filter.Filter; }
      set { m_filter.Filter = value; }
    }
  }
}
