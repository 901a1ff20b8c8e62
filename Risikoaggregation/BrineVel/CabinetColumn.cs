using System;
using Telerik.WinControls.UI;

namespace BrineVel
{
    /// <summary>
    /// Grid column of Cabinet values: CabinetCellElement paints them, CabinetEditor edits them.
    /// </summary>
    public class CabinetColumn : GridViewDataColumn
    {
        public CabinetColumn(string fieldName)
            : base(fieldName)
        {
        }

        public override Type GetCellType(GridViewRowInfo row)
        {
            return typeof(CabinetCellElement);
        }

        public override Type GetDefaultEditorType()
        {
            return typeof(CabinetEditor);
        }
    }
}
