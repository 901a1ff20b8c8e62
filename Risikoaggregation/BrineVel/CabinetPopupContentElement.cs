/*
 * Builds the drop-down popup body that edits a cabinet's picked illustration through a two-column
 * grid of labels and text boxes. The grid is generated from a ParameterLayout, with one auto-sized
 * row per parameter and each text box named after its parameter. InitializeWithData and SaveData
 * hand the grid's children to ParameterLayout, which finds the boxes by those names. Setting
 * LayoutParameter discards the current grid and builds a new one, and measuring enforces the
 * owning drop-down's minimum popup size.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Evdavik.Distribution;
using Telerik.WinControls;
using Telerik.WinControls.Layouts;
using Telerik.WinControls.UI;

namespace BrineVel
{
    public class CabinetPopupContentElement : LightVisualElement
    {
        private CabinetDropDownElement owningDropDown;
        private LayoutPanel layoutContainer;
        public CabinetPopupContentElement(CabinetDropDownElement editorElement)
        {
            this.owningDropDown = editorElement;

            this.SetDefaultValueOverride(RadElement.PaddingProperty, new Padding(6));
            // Going through the property setter builds the grid at once, so it exists before the
            // popup is first measured or filled with data.
            LayoutParameter = editorElement.Parameter;
        }

        private ParameterLayout m_layoutParameter;
        public ParameterLayout LayoutParameter 
        {
            get => m_layoutParameter;
            set
            {
                m_layoutParameter = value;
                if (this.layoutContainer != null)
                {
                    // Removing the old grid first keeps a single layout container among the
                    // children, so GridLayout and the data methods address the current one.
                    this.Children.Remove(this.layoutContainer);
                }

                if (value != null)
                {
                    this.layoutContainer = CreateLayoutContainer(value);
                    this.Children.Add(this.layoutContainer);
                }
            }
        }

        public CabinetDropDownElement DropDownElement => this.owningDropDown;

        public GridLayout GridLayout => (GridLayout)this.layoutContainer;

        public static LayoutPanel CreateLayoutContainer(ParameterLayout LayoutParameter)
        {
            // The column and row definitions this constructor creates are cleared and rebuilt
            // below so that each one uses auto sizing.
            GridLayout gridLayout = new GridLayout(2, LayoutParameter.Parameter.Count);

            gridLayout.Columns.Clear();
            gridLayout.Rows.Clear();

            gridLayout.Columns.Add(new GridLayoutColumn() { SizingType = GridLayoutSizingType.AutoSize });
            gridLayout.Columns.Add(new GridLayoutColumn() { SizingType = GridLayoutSizingType.AutoSize });

            foreach (DistributionParameter p in LayoutParameter.Parameter)
            {
                gridLayout.Rows.Add(new GridLayoutRow() { SizingType = GridLayoutSizingType.AutoSize });
            }

            gridLayout.StretchHorizontally = true;
            gridLayout.StretchVertically = false;

            int y = 0;
            foreach (DistributionParameter p in LayoutParameter.Parameter)
            {
                RadLabelElement rle = new RadLabelElement();
                rle.Text = p.Label;
                rle.SetValue(GridLayout.ColumnIndexProperty, 0);
                rle.SetValue(GridLayout.RowIndexProperty, y);
                gridLayout.Children.Add(rle);

                ParameterTextBox tb = new ParameterTextBox();
                // The Name must equal the parameter Name, because LoadWithData and SaveData locate
                // the box with First on that name.
                tb.Name = p.Name;
                tb.StretchVertically = false;
                tb.SetValue(GridLayout.ColumnIndexProperty, 1);
                tb.SetValue(GridLayout.RowIndexProperty, y);
                tb.SetValue(RadElement.MarginProperty, new Padding(3));
                tb.SetDefaultValueOverride(RadElement.AlignmentProperty, ContentAlignment.MiddleRight);
                tb.TextAlign = HorizontalAlignment.Right;
                gridLayout.Children.Add(tb);

                ++y;
            }

            return gridLayout;
        }

        protected override void CreateChildElements()
        {
            base.CreateChildElements();

            if (this.LayoutParameter == null)
            {
                return;
            }

            this.layoutContainer = CreateLayoutContainer(this.LayoutParameter);
            this.Children.Add(this.layoutContainer);
        }

        protected override SizeF MeasureOverride(SizeF availableSize)
        {
            // Sizes below one pixel in either direction are returned unchanged without measuring
            // the grid.
            if (availableSize.Width < 1 || availableSize.Height < 1)
            {
                return availableSize;
            }

            var size = availableSize;
            // The popup never measures smaller than the drop-down's minimums; 120 by 400 available
            // with a minimum width of 200 becomes 200 by 400, and that enlarged size is returned
            // as the desired size.
            if (size.Width < owningDropDown.MinPopupWidth)
            {
                size.Width = owningDropDown.MinPopupWidth;
            }
            if (size.Height < owningDropDown.MinPopupHeight)
            {
                size.Height = owningDropDown.MinPopupHeight;
            }

            this.layoutContainer.Measure(size);

            return new SizeF(size.Width, size.Height);
        }

        protected override SizeF ArrangeOverride(SizeF finalSize)
        {
            if (finalSize.Width < 1 || finalSize.Height < 1)
            {
                return finalSize;
            }

            // The grid receives the whole final area, starting at the top left corner.
            this.layoutContainer.Arrange(new RectangleF(0, 0, finalSize.Width, finalSize.Height));
            return finalSize;
        }

        internal void ProcessKeyPress(KeyPressEventArgs e)
        {
        }

        internal void ProcessKeyDown(KeyEventArgs e)
        {
        }

        internal void ProcessOperation(bool isPopupClosing)
        {
        }

        public void Reset()
        {
        }

        public class ParameterTextBox : RadTextBoxControlElement
        {
            private bool useit;
            protected override void OnKeyPress(KeyPressEventArgs e)
			{
                // The flag flips on every call and forwards only while it is set, so the first key
                // press is dropped, the second passed to the base handler, the third dropped, and
                // so on.
                if (useit)
                {
                    base.OnKeyPress(e);
                }
                useit = !useit;
            }
		}

        protected override System.Type ThemeEffectiveType
        {
            get
            {
                // Reporting the calculator content type makes the theme style this element the way
                // it styles that calculator popup content.
                return typeof(RadCalculatorContentElement);
            }
        }

        public void InitializeWithData(Cabinet value)
        {
            // Requires LayoutParameter to be set so that the grid exists; the grid's children are
            // searched by name for the matching text boxes.
            LayoutParameter.LoadWithData(value.PickedIllustration, this.layoutContainer.Children);
        }

        public void SaveData(Cabinet value)
        {
            LayoutParameter.SaveData(value.PickedIllustration, this.layoutContainer.Children);
        }
    }
}
