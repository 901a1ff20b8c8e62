/*
 * Declares a zoomable view that ZoomAgent drives: a zoom factor with a change event, the current
 * area, named areas to jump to or save, and a back-reference to its agent.
 */
using System;
using System.Windows.Forms;
using Evdavik.Commands;
namespace Evdavik.Commands
{
    public interface IZoomable
    {
        event EventHandler ZoomChanged;
        float Zoom { get; set; }
        ZoomArea CurrentArea { get; set; }
        void ZoomTo(string name);
        NamedAreas NamedAreas { get; set; }
        void SaveArea(ZoomArea z);
        ZoomAgent Agent { get; set; }
    }
}
