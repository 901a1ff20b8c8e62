using System;
using System.Globalization;
using System.Threading;

namespace Evdavik.GlobalRes
{
    public delegate void EmptyEventHandler();

    /// <summary>
    /// The UI culture of the Evdavik libraries. Setting Culture changes the thread's UI culture and
    /// tells every subscriber to translate itself again.
    /// </summary>
    public static class Resources
    {
        public static event EmptyEventHandler ResourceCultureChanged;

        public static CultureInfo Culture
        {
            get { return Thread.CurrentThread.CurrentUICulture; }
            set
            {
                Thread.CurrentThread.CurrentUICulture = value;
                if (ResourceCultureChanged != null)
                    ResourceCultureChanged();
            }
        }
    }
}
