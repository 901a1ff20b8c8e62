namespace Evdavik.BaseCtrl
{
    /// <summary>
    /// Flat button carrying an arbitrary data object, as used on dialogs like FormAbout.
    /// </summary>
    public class FlatButton : DataButton<object>
    {
    }
}
