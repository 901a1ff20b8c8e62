/*
 * Delegates for progress reports and options-dialog Apply and Help clicks.
 */
namespace Evdavik.BaseData
{
    public delegate void ProgressEventHandler(float progress);

    public delegate void ApplyClickedHandler(bool bOK);
    public delegate void HelpClickedHandler(System.Windows.Forms.TabPage page);
}
