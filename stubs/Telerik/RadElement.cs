// Stand-in for Telerik UI for WinForms, written for this project: the element tree.
// A RadElement is a light-weight visual inside a RadControl (or inside a grid cell, editor or
// popup). Rules of this stand-in:
// - Bounds/Location/Size are in the parent's coordinates. PaintOverride draws the element itself
//   into the given rectangle (its Bounds, in the parent's coordinates), then its children.
// - Measure/Arrange: Measure takes the room offered (margin included) and calls MeasureOverride;
//   Arrange places the element inside the given rectangle (margin, stretch and Alignment applied)
//   and calls ArrangeOverride with the element's own size. The default MeasureOverride and
//   ArrangeOverride lay every child over the padded area.
// - CreateChildElements runs once, from the RadElement constructor (before a derived constructor's
//   body and before object initializers).
// - Keys reach the focused element of a host control through OnKeyDown/OnKeyPress.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Telerik.WinControls.Paint;

namespace Telerik.WinControls
{
    public enum ElementVisibility
    {
        Visible,
        Hidden,
        Collapsed
    }

    /// <summary>A value slot of an element (set, default override or registered default).</summary>
    public class RadProperty
    {
        internal object DefaultValue { get; }

        RadProperty(object defaultValue)
        {
            DefaultValue = defaultValue;
        }

        internal static RadProperty Register(object defaultValue) => new RadProperty(defaultValue);
    }

    public class RadElementCollection : IEnumerable<RadElement>
    {
        readonly RadElement owner;
        readonly List<RadElement> items = new List<RadElement>();

        internal RadElementCollection(RadElement owner)
        {
            this.owner = owner;
        }

        public int Count => items.Count;

        public RadElement this[int index] => items[index];

        public void Add(RadElement element)
        {
            if (element == null) throw new ArgumentNullException(nameof(element));
            element.Parent?.Children.Remove(element);
            items.Add(element);
            element.SetParent(owner);
            owner.InvalidateLayout();
        }

        public bool Remove(RadElement element)
        {
            if (!items.Remove(element)) return false;
            element.SetParent(null);
            owner.InvalidateLayout();
            return true;
        }

        internal void Clear()
        {
            foreach (RadElement e in items.ToArray())
                Remove(e);
        }

        internal bool Contains(RadElement element) => items.Contains(element);

        public IEnumerator<RadElement> GetEnumerator() => items.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
    }

    public class RadElement : IDisposable
    {
        public static readonly RadProperty VisibilityProperty = RadProperty.Register(ElementVisibility.Visible);
        public static readonly RadProperty PaddingProperty = RadProperty.Register(Padding.Empty);
        public static readonly RadProperty MarginProperty = RadProperty.Register(Padding.Empty);
        public static readonly RadProperty AlignmentProperty = RadProperty.Register(ContentAlignment.MiddleLeft);

        readonly Dictionary<RadProperty, object> values = new Dictionary<RadProperty, object>();
        readonly Dictionary<RadProperty, object> defaults = new Dictionary<RadProperty, object>();
        Rectangle bounds;
        bool disposed;

        public RadElement()
        {
            Children = new RadElementCollection(this);
            CreateChildElements();
        }

        public string Name { get; set; }

        internal RadElement Parent { get; private set; }

        public RadElementCollection Children { get; }

        public bool StretchHorizontally { get; set; } = true;

        public bool StretchVertically { get; set; } = true;

        /// <summary>Layout ignores it: the program sets it only on a TextPrimitive it paints directly.</summary>
        public bool AutoSize { get; set; } = true;

        internal SizeF DesiredSize { get; private set; }

        /// <summary>Bounds in the parent's coordinates.</summary>
        internal Rectangle Bounds
        {
            get => bounds;
            set => bounds = value;
        }

        public Point Location
        {
            get => bounds.Location;
            set => Bounds = new Rectangle(value, bounds.Size);
        }

        public Size Size
        {
            get => bounds.Size;
            set => Bounds = new Rectangle(bounds.Location, value);
        }

        internal ElementVisibility Visibility
        {
            get => (ElementVisibility)GetValue(VisibilityProperty);
            set => SetValue(VisibilityProperty, value);
        }

        internal Padding Padding
        {
            get => (Padding)GetValue(PaddingProperty);
            set => SetValue(PaddingProperty, value);
        }

        public Padding Margin
        {
            get => (Padding)GetValue(MarginProperty);
            set => SetValue(MarginProperty, value);
        }

        public ContentAlignment Alignment
        {
            get => (ContentAlignment)GetValue(AlignmentProperty);
            set => SetValue(AlignmentProperty, value);
        }

        /// <summary>The host control of the tree this element is in, or null.</summary>
        internal RadControl ElementTree
        {
            get
            {
                RadElement e = this;
                while (e.Parent != null) e = e.Parent;
                return (e as RootRadElement)?.Control;
            }
        }

        /// <summary>The type whose look this element takes; the stand-in has one look per type.</summary>
        protected virtual Type ThemeEffectiveType => GetType();

        #region values

        internal object GetValue(RadProperty property)
        {
            if (values.TryGetValue(property, out object v)) return v;
            if (defaults.TryGetValue(property, out v)) return v;
            return property.DefaultValue;
        }

        public void SetValue(RadProperty property, object value)
        {
            values[property] = value;
            OnPropertyChanged(property);
        }

        /// <summary>Changes the value the property has while nobody set it.</summary>
        public void SetDefaultValueOverride(RadProperty property, object value)
        {
            defaults[property] = value;
            if (!values.ContainsKey(property)) OnPropertyChanged(property);
        }

        void OnPropertyChanged(RadProperty property)
        {
            if (property == VisibilityProperty)
                ElementTree?.SyncHostedControls();
            InvalidateLayout();
        }

        #endregion

        #region tree

        internal void SetParent(RadElement parent)
        {
            RadControl before = ElementTree;
            Parent = parent;
            RadControl after = ElementTree;
            if (before != after) NotifyTreeChanged(before, after);
        }

        internal void NotifyTreeChanged(RadControl before, RadControl after)
        {
            OnElementTreeChanged(before, after);
            foreach (RadElement child in Children)
                child.NotifyTreeChanged(before, after);
        }

        /// <summary>Called when the element moves into or out of a host control.</summary>
        internal virtual void OnElementTreeChanged(RadControl oldTree, RadControl newTree)
        {
        }

        public RadElement GetChildAt(int index) => Children[index];

        protected virtual void CreateChildElements()
        {
        }

        /// <summary>True while the element is not disposed and, when asked, sits in a host control.</summary>
        public bool IsInValidState(bool checkElementTree)
        {
            return !disposed && (!checkElementTree || ElementTree != null);
        }

        /// <summary>Bounds in the host control's client coordinates.</summary>
        internal Rectangle ControlBoundingRectangle
        {
            get
            {
                Rectangle r = bounds;
                for (RadElement p = Parent; p != null; p = p.Parent)
                    r.Offset(p.bounds.Location);
                return r;
            }
        }

        /// <summary>Visible here and in every parent.</summary>
        internal bool IsVisibleInTree
        {
            get
            {
                for (RadElement e = this; e != null; e = e.Parent)
                    if (e.Visibility != ElementVisibility.Visible) return false;
                return true;
            }
        }

        #endregion

        #region layout

        internal void InvalidateLayout()
        {
            ElementTree?.RequestLayout();
        }

        internal void Invalidate()
        {
            ElementTree?.Invalidate();
        }

        public void Measure(SizeF availableSize)
        {
            if (Visibility == ElementVisibility.Collapsed)
            {
                DesiredSize = SizeF.Empty;
                return;
            }
            Padding m = Margin;
            SizeF inner = new SizeF(Math.Max(0, availableSize.Width - m.Horizontal), Math.Max(0, availableSize.Height - m.Vertical));
            SizeF size = MeasureOverride(inner);
            DesiredSize = new SizeF(size.Width + m.Horizontal, size.Height + m.Vertical);
        }

        public void Arrange(RectangleF finalRect)
        {
            if (Visibility == ElementVisibility.Collapsed)
            {
                Bounds = Rectangle.Empty;
                return;
            }
            Padding m = Margin;
            RectangleF r = new RectangleF(finalRect.X + m.Left, finalRect.Y + m.Top, Math.Max(0, finalRect.Width - m.Horizontal), Math.Max(0, finalRect.Height - m.Vertical));
            float w = StretchHorizontally ? r.Width : Math.Min(r.Width, DesiredSize.Width - m.Horizontal);
            float h = StretchVertically ? r.Height : Math.Min(r.Height, DesiredSize.Height - m.Vertical);
            float x = r.X, y = r.Y;
            ContentAlignment a = Alignment;
            StringAlignment ha = Horizontal(a), va = Vertical(a);
            if (ha == StringAlignment.Center) x += (r.Width - w) / 2;
            else if (ha == StringAlignment.Far) x += r.Width - w;
            if (va == StringAlignment.Center) y += (r.Height - h) / 2;
            else if (va == StringAlignment.Far) y += r.Height - h;
            Bounds = Rectangle.Round(new RectangleF(x, y, w, h));
            ArrangeOverride(new SizeF(bounds.Width, bounds.Height));
        }

        /// <summary>The horizontal part of an alignment: Near (left), Center or Far (right).</summary>
        internal static StringAlignment Horizontal(ContentAlignment a) =>
            (a & (ContentAlignment.TopCenter | ContentAlignment.MiddleCenter | ContentAlignment.BottomCenter)) != 0 ? StringAlignment.Center
            : (a & (ContentAlignment.TopRight | ContentAlignment.MiddleRight | ContentAlignment.BottomRight)) != 0 ? StringAlignment.Far
            : StringAlignment.Near;

        /// <summary>The vertical part of an alignment: Near (top), Center or Far (bottom).</summary>
        internal static StringAlignment Vertical(ContentAlignment a) =>
            (a & (ContentAlignment.MiddleLeft | ContentAlignment.MiddleCenter | ContentAlignment.MiddleRight)) != 0 ? StringAlignment.Center
            : (a & (ContentAlignment.BottomLeft | ContentAlignment.BottomCenter | ContentAlignment.BottomRight)) != 0 ? StringAlignment.Far
            : StringAlignment.Near;

        /// <summary>Measures the children in the padded room; returns the largest child plus padding.</summary>
        protected virtual SizeF MeasureOverride(SizeF availableSize)
        {
            Padding p = Padding;
            SizeF inner = new SizeF(Math.Max(0, availableSize.Width - p.Horizontal), Math.Max(0, availableSize.Height - p.Vertical));
            SizeF content = MeasureContent(inner);
            float w = content.Width, h = content.Height;
            foreach (RadElement child in Children)
            {
                child.Measure(inner);
                w = Math.Max(w, child.DesiredSize.Width);
                h = Math.Max(h, child.DesiredSize.Height);
            }
            return new SizeF(w + p.Horizontal, h + p.Vertical);
        }

        /// <summary>Size of what the element draws itself (text), apart from its children.</summary>
        internal virtual SizeF MeasureContent(SizeF availableSize) => SizeF.Empty;

        protected virtual SizeF ArrangeOverride(SizeF finalSize)
        {
            Padding p = Padding;
            RectangleF inner = new RectangleF(p.Left, p.Top, Math.Max(0, finalSize.Width - p.Horizontal), Math.Max(0, finalSize.Height - p.Vertical));
            foreach (RadElement child in Children)
                child.Arrange(inner);
            return finalSize;
        }

        #endregion

        #region paint

        internal void Paint(IGraphics graphics)
        {
            if (Visibility != ElementVisibility.Visible || bounds.Width <= 0 || bounds.Height <= 0) return;
            PaintOverride(graphics, bounds, 0f, new SizeF(1f, 1f), false);
        }

        /// <summary>Draws the element into clipRectangle (parent coordinates), then its children.</summary>
        protected virtual void PaintOverride(IGraphics screenRadGraphics, Rectangle clipRectangle, float angle, SizeF scale, bool useRelativeTransformation)
        {
            Graphics g = (Graphics)screenRadGraphics.UnderlayGraphics;
            System.Drawing.Drawing2D.GraphicsState state = g.Save();
            g.IntersectClip(bounds);
            PaintElement(screenRadGraphics, clipRectangle);
            g.TranslateTransform(bounds.X, bounds.Y);
            foreach (RadElement child in Children)
                child.Paint(screenRadGraphics);
            g.Restore(state);
        }

        /// <summary>Draws the element's own fill, border and text; nothing for a bare element.</summary>
        internal virtual void PaintElement(IGraphics graphics, Rectangle rectangle)
        {
        }

        #endregion

        #region input

        public bool Focus()
        {
            RadControl host = ElementTree;
            if (host == null) return false;
            host.FocusElement(this);
            return true;
        }

        internal void CallKeyDown(KeyEventArgs e) => OnKeyDown(e);
        internal void CallKeyPress(KeyPressEventArgs e) => OnKeyPress(e);

        protected virtual void OnKeyDown(KeyEventArgs e)
        {
        }

        protected virtual void OnKeyPress(KeyPressEventArgs e)
        {
        }

        internal virtual void OnMouseDown(MouseEventArgs e)
        {
        }

        /// <summary>The deepest visible element under a point given in this element's parent coordinates.</summary>
        internal RadElement HitTest(Point p)
        {
            if (Visibility != ElementVisibility.Visible || !bounds.Contains(p)) return null;
            Point local = new Point(p.X - bounds.X, p.Y - bounds.Y);
            for (int i = Children.Count - 1; i >= 0; i--)
            {
                RadElement hit = Children[i].HitTest(local);
                if (hit != null) return hit;
            }
            return this;
        }

        #endregion

        public void Dispose()
        {
            if (disposed) return;
            DisposeManagedResources();
            disposed = true;
        }

        protected virtual void DisposeManagedResources()
        {
            foreach (RadElement child in Children)
                child.Dispose();
        }
    }

    /// <summary>Root of a host control's tree; its bounds are the control's client area.</summary>
    public class RootRadElement : RadElement
    {
        internal RootRadElement(RadControl control)
        {
            Control = control;
        }

        internal RadControl Control { get; }

        /// <summary>The bounds the designer saved for the control.</summary>
        public Rectangle ControlBounds { get; set; }
    }
}
