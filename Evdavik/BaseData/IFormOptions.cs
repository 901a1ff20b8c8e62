/*
 * Options dialog contract: Apply, OK and Help buttons, a design-mode flag, and Apply, Help and
 * culture-load events.
 */
using Evdavik.GlobalRes;

namespace Evdavik.BaseData
{
  public interface IFormOptions
  {
    System.Windows.Forms.Button ApplyButton {get;}
    System.Windows.Forms.Button OKButton {get;}
    System.Windows.Forms.Button HelpButton {get;}

    bool DesignMode { get; }

    event ApplyClickedHandler ApplyClicked;
    event HelpClickedHandler HelpClicked;
    event EmptyEventHandler LoadCulture;
  }
}
