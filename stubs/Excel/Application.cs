// Stand-in for Excel, written for this project: Excel is a host program reached through COM by
// CreateObject("Excel.Application"), and there is no COM under Mono. Mono's
// Interaction.CreateObject makes the class whose ProgId fits from the assemblies beside the program,
// so this plain class plugs in. It keeps the cells it is given; late-bound callers use Workbooks.Add(),
// ActiveSheet, Cells(row, column).Value and Visible.
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Excel
{
	[ProgId("Excel.Application")]
	public class Application
	{
		public Application()
		{
			Workbooks = new Workbooks(this);
			Last = this;
		}

		/// <summary>The application CreateObject made last, as GetObject would find the running one.</summary>
		public static Application Last { get; private set; }

		public Workbooks Workbooks { get; }

		/// <summary>The workbook added last (none before Workbooks.Add()).</summary>
		public Workbook ActiveWorkbook { get; internal set; }

		public Worksheet ActiveSheet => ActiveWorkbook?.ActiveSheet;

		/// <summary>Nothing is shown here; the flag is kept.</summary>
		public bool Visible { get; set; }
	}

	public class Workbooks
	{
		private readonly Application m_application;

		internal Workbooks(Application application)
		{
			m_application = application;
		}

		/// <summary>A new workbook with one empty sheet; it becomes the active one.</summary>
		public Workbook Add()
		{
			var book = new Workbook();
			m_application.ActiveWorkbook = book;
			return book;
		}
	}

	public class Workbook
	{
		public Worksheet ActiveSheet { get; } = new Worksheet();
	}

	public class Worksheet
	{
		private readonly Dictionary<long, object> m_values = new Dictionary<long, object>();

		/// <summary>The cell at a 1-based row and column.</summary>
		public Range Cells(int row, int column)
		{
			return new Range(this, row, column);
		}

		internal object Get(int row, int column)
		{
			object v;
			return m_values.TryGetValue(((long)row << 32) | (uint)column, out v) ? v : null;
		}

		internal void Set(int row, int column, object value)
		{
			long key = ((long)row << 32) | (uint)column;
			if (value == null) m_values.Remove(key);
			else m_values[key] = value;
		}
	}

	/// <summary>One cell of a sheet.</summary>
	public class Range
	{
		private readonly Worksheet m_sheet;

		internal Range(Worksheet sheet, int row, int column)
		{
			m_sheet = sheet;
			Row = row;
			Column = column;
		}

		private int Row { get; }

		private int Column { get; }

		public object Value
		{
			get { return m_sheet.Get(Row, Column); }
			set { m_sheet.Set(Row, Column, value); }
		}
	}
}
