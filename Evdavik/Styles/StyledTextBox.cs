/*
 * A TextBox that raises InternalPaint after its own painting, so a styler such as TextStyler can
 * draw its marker over the box.
 */
using System.Windows.Forms;
using System.Drawing;

namespace Evdavik.Styles
{
    /// <summary>
    /// TextBox welches sich stylen läßt
    /// </summary>
    public class StyledTextBox : System.Windows.Forms.TextBox
    {
        /// <summary>
        /// wird bei WM_PAINT angestossen
        /// </summary>
        public event PaintEventHandler InternalPaint;

        protected override void WndProc(ref System.Windows.Forms.Message m)
        {
            // In the designer, every message goes straight to the base class and InternalPaint is
            // never raised.
            if (!this.DesignMode)
            {
                // Paint, non-client paint and erase-background messages run through normal
                // processing first. Subscribers then draw on a fresh Graphics, which is disposed
                // afterwards, so the box's own painting does not cover their drawing.
                switch ((ApiMessages)m.Msg)
                {
                    case ApiMessages.WM_PAINT: //lässt einen eigenen Bereich zu
                    case ApiMessages.WM_NCPAINT: //Lässt einen Rahmenbereich zu
                    case ApiMessages.WM_ERASEBKGND: //Hintergrund wird gelöscht
                        this.DefWndProc(ref m);
                        base.WndProc(ref m);

                        if (InternalPaint != null)
                        {
                            System.Drawing.Graphics gr = this.CreateGraphics();
                            InternalPaint(this, new PaintEventArgs(gr, this.Bounds));
                            gr.Dispose();
                            break;
                        }
                        base.WndProc(ref m);
                        break;
                    default:
                        base.WndProc(ref m);
                        break;
                }
            }
            else
            {
                base.WndProc(ref m);
            }
        }
    }
}
