/*
 * Describes one grid column: its key name, a display label of any type, whether it may be grouped,
 * cell alignment, width bounds, a span and an optional link to saved ColumnSettings. Every
 * constructor chains down to the parameterless one, so align starts at TopLeft and span at 1
 * unless an overload sets them.
 */
using System.Windows.Forms;
using Evdavik.Controls;

namespace Evdavik.Commands
{
    public class ColumnDefinition
    {
        public string name;
        public object label;
        public bool cangroup;
        public DataGridViewContentAlignment align;
        public float minwidth;
        public float maxwidth;
        public int span;

        public ColumnSettings settings;

        public ColumnDefinition()
        {
            align = DataGridViewContentAlignment.TopLeft;
            // A column covers one cell unless a caller widens it.
            span = 1;
        }
        public ColumnDefinition(string name, object label)
            : this()
        {
            this.name = name;
            this.label = label;
        }
        public ColumnDefinition(string name, object label, bool cangroup)
            : this(name, label)
        {
            this.cangroup = cangroup;
        }
        public ColumnDefinition(string name, object label, DataGridViewContentAlignment align)
            : this(name, label)
        {
            this.align = align;
        }
        /// <summary>
        /// Chains through the cangroup overload, which chains through the name and label one, so
        /// all three setups run before align is overwritten.
        /// </summary>
        public ColumnDefinition(string name, object label, bool cangroup, DataGridViewContentAlignment align)
            : this(name, label, cangroup)
        {
            this.align = align;
        }
    }
}
