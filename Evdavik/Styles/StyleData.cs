/*
 * Pairs a StyleClass with one Style and keeps its resolved StyleValue, which stylers read and
 * update in place. Setting Value writes to the style class and to that cached StyleValue together.
 */
using System.Collections.Generic;

namespace Evdavik.Styles
{
    public class StyleData
    {
        public readonly Style style;
        public readonly StyleClass styleclass;
        public readonly StyleValue stylevalue;
        #region public 

        public StyleData(StyleClass styleclass, Style style) 
        {
            this.styleclass = styleclass;
            this.style = style;
            stylevalue = styleclass.GetExtendedValue(style);
        }

        /// <summary>
        /// Null only marks the entry inherited and leaves the class entry and the cached value as
        /// they are. Any other value is stored in the class and in the cache, and inherited is
        /// cleared.
        /// </summary>
        public object Value 
        {
            get { return stylevalue.Value; }
            set 
            {
                if (value == null)
                    stylevalue.inherited = true;
                else 
                {
                    styleclass[style] = value;
                    stylevalue.Value = value;
                    if (stylevalue.inherited)
                    {
                        stylevalue.inherited = false;
                    }
                }
            }
        }

        /// <summary>
        /// Returns a new list that styleclass.AllValues fills for this style.
        /// </summary>
        public List<IStyleClass> AllValues()
        {
            List<IStyleClass> list = new List<IStyleClass>();
            styleclass.AllValues(style, list);
            return list;
        }
        #endregion
    }
}
