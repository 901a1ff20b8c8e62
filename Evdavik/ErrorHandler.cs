using System;
using System.Windows.Forms;

namespace Evdavik
{
    /// <summary>
    /// Shows an error to the user; never throws.
    /// </summary>
    public static class ErrorHandler
    {
        public static string ApplicationName = Application.ProductName;

        /// <summary>
        /// When set, the message shows the exception's stack trace too.
        /// </summary>
        public static bool Stacktrace;

        public static void ReportError(Exception ex)
        {
            ReportError(ex, string.Empty, false);
        }

        public static void ReportError(Exception ex, string text, bool inner)
        {
            try
            {
                string msg = string.IsNullOrEmpty(text) ? ex.Message : text + Environment.NewLine + ex.Message;
                for (Exception e = ex.InnerException; inner && e != null; e = e.InnerException)
                    msg += Environment.NewLine + e.Message;
                if (Stacktrace)
                    msg += Environment.NewLine + Environment.NewLine + ex.StackTrace;
                System.Diagnostics.Trace.WriteLine(msg);
                Message.Box(msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            catch (Exception)
            {
            }
        }
    }

    /// <summary>
    /// Message boxes with the application's name as caption; Str looks its text up in
    /// Localized.Strings.
    /// </summary>
    public static class Message
    {
        public static DialogResult Box(string text)
        {
            return Box(text, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        public static DialogResult Box(string text, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            return MessageBox.Show(text, ErrorHandler.ApplicationName, buttons, icon);
        }

        public static DialogResult Str(string key)
        {
            return Box(GlobalRes.Localized.Strings[key]);
        }

        public static DialogResult Str(string key, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            return Box(GlobalRes.Localized.Strings[key], buttons, icon);
        }
    }

    /// <summary>
    /// Named files of the application's configuration (appSettings); null when absent.
    /// </summary>
    public static class configfile
    {
        public static string filename(string key)
        {
            return System.Configuration.ConfigurationManager.AppSettings[key];
        }
    }
}
