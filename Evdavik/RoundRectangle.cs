/*
 * Builds a GraphicsPath for a rectangle whose four corners can each be rounded and whose four
 * sides can each be left out. Two flag sets and one radius choose the shape, and by default every
 * corner is rounded and every side is drawn, with radius 5. Path adds the pieces clockwise,
 * starting at the left-top corner: a corner arc, then the side after it, and so on round to the
 * left side. Each side is trimmed by the capped radius only at the ends that meet a rounded
 * corner.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Evdavik {
    public class RoundRectangle {
        #region Declarations

        /// <summary>
        /// Selects which straight sides Path adds. Values combine with |, and All is the sum of the
        /// four single bits (1+2+4+8 = 15).
        /// </summary>
        [Flags]
        public enum Edge : int {
            Left = 1,
            Top = 2,
            Right = 4,
            Bottom = 8,
            None = 0,
            All = 15
        }

        /// <summary>
        /// Selects which corners Path draws as quarter arcs. Where a corner's bit is clear, no arc
        /// is added and the adjoining sides run out to the exact corner point.
        /// </summary>
        [Flags]
        public enum Round : int {
            LeftTop = 1,
            RightTop = 2,
            LeftBottom = 4,
            RightBottom = 8,
            None = 0,
            All = LeftTop | RightTop | LeftBottom | RightBottom
        }

        private Edge m_Edges;
        private Round m_Rounds;

        private float m_radius;
        #endregion

        #region Ctors
        /// <summary>
        /// The defaults draw a fully rounded, fully outlined rectangle with radius 5, before the
        /// cap in Path is applied.
        /// </summary>
        public RoundRectangle() {
            m_Rounds = Round.All;
            m_Edges = Edge.All;
            m_radius = 5;
        }
        #endregion

        #region Operations

        public Edge Edges {
            get { return m_Edges; }
            set { m_Edges = value; }
        }

        public Round Rounds {
            get { return m_Rounds; }
            set { m_Rounds = value; }
        }

        /// <summary>
        /// The stored value is used as given; Path caps it per rectangle, so one instance can serve
        /// rectangles of any size.
        /// </summary>
        public float Radius {
            get { return m_radius; }
            set { m_radius = value; }
        }

        public System.Drawing.Drawing2D.GraphicsPath Path(System.Drawing.RectangleF Rect) {
            // The local r caps the radius below half the width or height (a 20x10 rectangle allows
            // at most 10/2.2, about 4.5); the arcs and lines below use r.
            float r = Math.Min(Rect.Width / 2.2f, Math.Min(m_radius, Rect.Height / 2.2f));
            // The arcs use bounding boxes of 2*r by 2*r anchored at the corners. For example, the
            // right-top arc of a 20x10 rectangle at the origin, with r about 4.5, starts at x = 20
            // - 9.1.
            System.Drawing.Drawing2D.GraphicsPath path = new System.Drawing.Drawing2D.GraphicsPath(System.Drawing.Drawing2D.FillMode.Winding);

            // Each arc spans 2*r square boxes; straight sides are shortened by r at
            // rounded corners so they meet the arc ends.
            if ((Rounds & Round.LeftTop) != 0)
                path.AddArc(Rect.Left, Rect.Top, r * 2, r * 2, 180, 90);
            if ((Edges & Edge.Top) != 0)
                path.AddLine(Rect.Left + ((Rounds & Round.LeftTop) != 0 ? r : 0), Rect.Top, Rect.Right - ((Rounds & Round.RightTop) != 0 ? r : 0), Rect.Top);
            if ((Rounds & Round.RightTop) != 0)
                path.AddArc(Rect.Right - 2 * r, Rect.Top, r * 2, r * 2, 270, 90);
            if ((Edges & Edge.Right) != 0)
                path.AddLine(Rect.Right, Rect.Top + ((Rounds & Round.RightTop) != 0 ? r : 0), Rect.Right, Rect.Bottom - ((Rounds & Round.RightBottom) != 0 ? r : 0));
            if ((Rounds & Round.RightBottom) != 0)
                path.AddArc(Rect.Right - 2 * r, Rect.Bottom - 2 * r, r * 2, r * 2, 0, 90);
            if ((Edges & Edge.Bottom) != 0)
                path.AddLine(Rect.Right - ((Rounds & Round.RightBottom) != 0 ? r : 0), Rect.Bottom, Rect.Left + ((Rounds & Round.LeftBottom) != 0 ? r : 0), Rect.Bottom);
            if ((Rounds & Round.LeftBottom) != 0)
                path.AddArc(Rect.Left, Rect.Bottom - 2 * r, r * 2, r * 2, 90, 90);
            if ((Edges & Edge.Left) != 0)
                path.AddLine(Rect.Left, Rect.Bottom - ((Rounds & Round.LeftBottom) != 0 ? r : 0), Rect.Left, Rect.Top + ((Rounds & Round.LeftTop) != 0 ? r : 0));

            // The caller receives a new GraphicsPath, which is IDisposable, and is responsible for
            // disposing it.
            return path;
        }
        #endregion
    }
}
