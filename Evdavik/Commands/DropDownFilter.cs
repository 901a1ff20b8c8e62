/*
 * Lets the user pick a column and type a filter text in a drop-down, and converts that choice to
 * and from a FilterContent. Columns registered with Add go into the FilterControl's column box as
 * FilterColumn objects, text shown by their label and matched by id. Reading Filter gives null
 * when no column is selected. Setting it selects the column whose id matches or clears both boxes.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Evdavik.Commands
{
    public class FilterColumn
    {
        public string id;
        public string label;

        public override string ToString()
        {
 	         return label;
        }
    }

    public class FilterContent
    {
        public string column;
        public string content;

        /// <summary>
        /// True when either part is null or empty, so a column with no filter text counts as no
        /// filter.
        /// </summary>
        public bool IsEmpty
        {
            get
            {
                return
                    string.IsNullOrEmpty(column) ||
                    string.IsNullOrEmpty(content);
            }
        }
    }

    public class DropDownFilter : DropDownControl
    {
        protected List<FilterColumn> m_list;

        public DropDownFilter()
        {
            m_list = new List<FilterColumn>();
        }

        public void Add(string key, string description)
        {
            m_list.Add(new FilterColumn() { id = key, label = description });
        }

        protected override void CreateClient()
        {
            FilterControl client = new FilterControl();
            m_client = client;

            UpdateClient();
        }

        /// <summary>
        /// Null until SetButton has created the client, so Filter and UpdateClient need SetButton
        /// first.
        /// </summary>
        private FilterControl FC { get { return m_client as FilterControl; } }

        public void UpdateClient()
        {
            if (m_client == null)
                throw new System.InvalidProgramException("call to UpdateClient before CreateClient");

            FC.columnsBox.Items.Clear();
            // Adds the FilterColumn objects themselves, so the selection can be cast back to read
            // its id.
            foreach (FilterColumn item in m_list)
                FC.columnsBox.Items.Add(item);
        }

        public FilterContent Filter
        {
            get
            {
                if (FC.columnsBox.SelectedItem == null)
                    return null;

                FilterColumn selected = (FilterColumn)FC.columnsBox.SelectedItem;
                // The text is taken as typed and may be empty; IsEmpty then reports true.
                return new FilterContent() { column = selected.id, content = FC.filterBox.Text };
            }
            set
            {
                // A null value, or one whose column matches no id, falls through to clearing the
                // selection and text. The match ignores case: column "NAME" selects the item with
                // id "name".
                if (value != null)
                {
                    foreach (FilterColumn item in FC.columnsBox.Items)
                    {
                        if (String.Compare(item.id, value.column, true) == 0)
                        {
                            FC.columnsBox.SelectedItem = item;
                            FC.filterBox.Text = value.content;
                            return;
                        }
                    }
                }

                FC.columnsBox.SelectedItem = null;
                FC.filterBox.Text = string.Empty;
            }
        }
    }
}
