using System.Collections.Generic;
using System.Windows.Forms;

namespace Evdavik.BaseData
{
	public class StatusMessage
	{
		public IStatusProvider sender;
		public string text;
		public int progress;

	}
	
	/// <summary>
	/// provide general access to all status messages, whereever they are written
	/// </summary>
	public static class StatusMessages
	{
		private static List<IStatusProvider> m_list;
		public static event SetStatusHandler SetStatus;
		
		static StatusMessages()
		{
			m_list = new List<IStatusProvider>();
		}
		
		public static void RegisterProvider(IStatusProvider provider)
		{
			m_list.Add(provider);
			// Providers are never unregistered; the static handler keeps each one referenced.
			provider.SetStatus += new SetStatusHandler(OnSetStatus);
		}
		
		private static void OnSetStatus(StatusMessage msg)
		{
			if (SetStatus!=null)
				SetStatus(msg);
			
			if (m_label!=null)
			{
				// An empty text hides the label; like the progress, it is marshalled to the UI
				// thread when it arrives from a worker thread.
				MethodInvoker show = delegate {
					m_label.Visible = !string.IsNullOrEmpty(msg.text);
					m_label.Text = msg.text;
				};
				if (m_label.Owner!=null && m_label.Owner.InvokeRequired)
					m_label.Owner.BeginInvoke(show);
				else
					show();
			}
			
			if (m_bar!=null && msg!=null)
			{
				// Progress may arrive from worker threads; it is marshalled to the UI thread
				// asynchronously.
				if (m_bar.ProgressBar.InvokeRequired)
					m_bar.ProgressBar.BeginInvoke(new SetStatusDelegate(InvokeSetStatus), msg.progress);
				else
					InvokeSetStatus(msg.progress);
			}
		}
		
		public delegate void SetStatusDelegate(int progress);
		
		private static void InvokeSetStatus(int progress)
		{
			// A negative progress hides the bar; values at or above zero show it and set the
			// value.
			if (progress >= 0)
			{
				if (!m_bar.Visible) m_bar.Visible = true;
				if (m_bar.Value!=progress) m_bar.Value = progress;
			} else {
				if (m_bar.Visible) m_bar.Visible = false;
			}
		}
		
		private static ToolStripLabel m_label;
		private static ToolStripProgressBar m_bar;
		
		public static void RegisterStatusStrip(ToolStripLabel label, ToolStripProgressBar bar)
		{
			m_bar = bar;
			m_label = label;
		}
	}
}
