using System.Drawing;

namespace Evdavik.Render
{
    /// <summary>
    /// Colours of printed charts: background gradient and frame.
    /// </summary>
    public class ChartRenderInfo
    {
        public static Color FromColor = Color.White;
        public static Color ToColor = Color.White;
        public static Color FrameColor = Color.Black;
    }
}
