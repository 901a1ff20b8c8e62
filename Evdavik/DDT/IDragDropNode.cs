/*
 * Declares the contracts for drag and drop between nodes. Every node exposes a back color and
 * bounds. A source builds the IDataObject, reports the allowed effects and can delete itself. A
 * target tests and converts the incoming data and places it inside itself, before it or after it.
 * A sibling hands the drop to its parent target. Also declares sequential-layout structs for Win32
 * custom-draw notifications, with constants for the draw stage and item state.
 */
using System;
#pragma warning disable 1591

namespace DDT
{
	public interface IDragDropNode
	{
		System.Drawing.Color DTBackColor { get; set; }
		System.Drawing.Rectangle DTBounds { get; }
	}
	/// <summary>
	/// Marks an element that can be dragged and dropped.
	/// </summary>
	public interface IDragData
	{
	}
	public interface IDragSource:IDragDropNode
	{
		System.Windows.Forms.IDataObject CreateDragData();
		void DeleteSource();
		System.Windows.Forms.DragDropEffects GetAllowedEffects();
	}
	public interface IDropTarget: IDragDropNode
	{
		bool CanDrop(System.Windows.Forms.IDataObject data);

		void DropInside(DropData drop);

		IDragData FromDragData(System.Windows.Forms.IDataObject data);

		void ParentInsertChildAfter(DropData drop);

		void ParentInsertChildBefore(DropData drop);

    }
	public interface IDropTargetSibling: IDragDropNode
	{
		IDropTarget DragDropParent();

		bool HasDragDropParent();

	}

	/// <summary>
	/// Pack = 4 and Size = 12 fix the marshalled header at three 4-byte fields.
	/// </summary>
	[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack = 4, Size = 12)]
	public struct  NMHDR
	{
		public uint hwnd;
		public uint id;
		public int code;
	}
	[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack = 4)]
	public struct  rect
	{
		public int left;
		public int top;
		public int right;
		public int bottom;
	}
	[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack = 4)]
	public struct  NMCUSTOMDRAWINFO
	{
		public const int CDDS_PREPAINT = 0x1;
		public const int CDDS_POSTPAINT = 0x2;
		public const int CDDS_PREERASE = 0x3;
		public const int CDDS_POSTERASE = 0x4;
		/// <summary>
		/// Item stages are this flag OR'd with a base stage, so 65537 (0x10001) is CDDS_ITEM |
		/// CDDS_PREPAINT.
		/// </summary>
		public const int CDDS_ITEM = 65536;
		public const int CDDS_ITEMPREPAINT = 65537;
		public const int CDDS_ITEMPOSTPAINT = 65538;
		public const int CDDS_ITEMPREERASE = 65539;
		public const int CDDS_ITEMPOSTERASE = 65540;
		public const int CDDS_SUBITEM = 131072;
		// per CUSTOMDRAW item state flags
		public const int CDIS_SELECTED = 0x1;
		public const int CDIS_GRAYED = 0x2;
		public const int CDIS_DISABLED = 0x4;
		public const int CDIS_CHECKED = 0x8;
		public const int CDIS_FOCUS = 0x10;
		public const int CDIS_DEFAULT = 0x20;
		public const int CDIS_HOT = 0x40;
		public const int CDIS_MARKED = 0x80;
		public const int CDIS_INDETERMINATE = 0x100;
		/// <summary>
		/// The header comes first so the struct lines up with the notification's leading NMHDR.
		/// </summary>
		public NMHDR hrd;
		public int dwdrawstage;
		public IntPtr hdc;
		public rect rc;
		public IntPtr dwitemspec;
		/// <summary>
		/// Holds CDIS flags combined bitwise, so a selected, focused item reads 0x11.
		/// </summary>
		public uint itemstate;
		public IntPtr itemlparam;
		public int clrtext;
		public int clrtextbk;
		public int ilevel;
	}
}
#pragma warning restore 1591
