using System;

namespace Evdavik.BaseCtrl
{
    /// <summary>
    /// Names the help page of a control class; control names a child control, empty for the whole class.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class, AllowMultiple = true)]
    public class HelpAttribute : Attribute
    {
        public string control;
        public string url;

        public HelpAttribute(string control, string url)
        {
            this.control = control ?? string.Empty;
            this.url = url;
        }
    }
}
