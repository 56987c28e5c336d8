namespace GUI
{
    using System = global::System;
	/// <summary>
	/// Shared handles and layer numbers set once and read by clsGUI and the rest of the program.
	/// </summary>
	public class GUIcommon
	{

		public static int lgnd;
		public static int Lpole;
		public static int Lpole_thick;
		public static int Lccts;
		public static int Lccts_thick;
		public static int lPts;
		public static int LGrid;
		public static int lNotes;
		public static int lObjects;
		public static int lText;
		public static int lCCTLabels;
		public static int Wfrm;
		public static int Hfrm; //these two are for a Windows display form, not currently used.
		public static int Hmenu;
		/// <summary>
		/// The window, drawing and block handles must be set before clsGUI methods run.
		/// </summary>
		public static int hLcWnd;
		public static int hLcDrw;
		public static int hBLock;
		
	}
	
	/// <summary>
	/// Where multi-line text hangs from its insertion point (the Align of clsGUI.AddMtext).
	/// </summary>
	public enum CTextAttachmentPoint
	{
		AttachTopLeft = (int)Lcad.acConstants.LC_TR_TOP_LEFT
	}
}
