/*
 * Wraps the Lcad drawing engine for the program's GUI. ResetGUI must run first: it starts the
 * engine, creates the window, drawing, model block and layers, and stores their handles in the
 * static GUIcommon fields that every other method reads. The Add methods put entities into that
 * model block and return the engine's int handle widened to IntPtr; the setters narrow it back to
 * int. LitecadHandlers routes engine callbacks into private Proc methods, which fill MouseXY and
 * then raise parameterless events, so subscribers read MouseXY to get the details.
 * SaveCurrentWindow and RestoreWindow share four view fields.
 */
using System;
using System.Collections.Generic;
using System.Linq;


namespace GUI
{
    using System = global::System;

public class clsGUI
{
	
	/// <summary>
	/// Layr is a layer number stored by ResetGUI, such as GUIcommon.Lpole; it is written as a
	/// handle property of the drawing in hLcDrw.
	/// </summary>
	public void SetToLayer(int Layr)
	{
		
		Lcad.PropPutHandle(GUIcommon.hLcDrw, 511, Layr);
		
	}  //set current layer to this one
	
	
	public void ZoomExtents()
	{
		
		Lcad.WndExeCommand(GUIcommon.hLcWnd, 403, 0);
		
	}  //extents is on the toolbar
	/// <summary>
	/// Takes an int handle, so an IntPtr returned by AddLine and the other Add methods must be cast
	/// back before it is passed here.
	/// </summary>
	public void EraseObject(int Hdl)
	{
		
		Lcad.EntErase(Hdl, -1);
		
	}   //remove Ent from drawing
	
	
	/// <summary>
	/// Backing list of MouseMoved handlers; it is null while nobody subscribes, which is why
	/// ProcMouseMove invokes it with ?.
	/// </summary>
	[field : System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)] private MouseMovedEventHandler MouseMovedEvent;
	
	public event MouseMovedEventHandler MouseMoved
	{
		
		add
		{
			
			// Lock-free subscribe: read the current list, build a combined delegate, and install
			// it only if the field still holds what was read.
			MouseMovedEventHandler MouseMovedEvent = this.MouseMovedEvent;
			MouseMovedEventHandler obj_Renamed;
			do
			{
				
				obj_Renamed = MouseMovedEvent;
				MouseMovedEventHandler value2 = (MouseMovedEventHandler) System.Delegate.Combine(obj_Renamed, value);
				// CompareExchange returns the field's value before the swap; if another thread
				// changed it meanwhile, the loop retries with that newer list.
				MouseMovedEvent = System.Threading.Interlocked.CompareExchange<MouseMovedEventHandler>(ref this.MouseMovedEvent, value2, obj_Renamed);
				
			} while ((object) MouseMovedEvent != (object) obj_Renamed);
			
		}
		remove
		{
			
			MouseMovedEventHandler MouseMovedEvent = this.MouseMovedEvent;
			MouseMovedEventHandler obj_Renamed;
			do
			{
				
				obj_Renamed = MouseMovedEvent;
				// Removing the last handler leaves null, so the event then has no subscribers and
				// is not raised.
				MouseMovedEventHandler value2 = (MouseMovedEventHandler) System.Delegate.Remove(obj_Renamed, value);
				MouseMovedEvent = System.Threading.Interlocked.CompareExchange<MouseMovedEventHandler>(ref this.MouseMovedEvent, value2, obj_Renamed);
				
			} while ((object) MouseMovedEvent != (object) obj_Renamed);
			
		}
		
	}
	
	[field : System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)] private MouseLBdownEventHandler MouseLBdownEvent;
	
	/// <summary>
	/// Same lock-free add and remove scheme as MouseMoved, for left-button presses.
	/// </summary>
	public event MouseLBdownEventHandler MouseLBdown
	{
		
		add
		{
			
			MouseLBdownEventHandler MouseLBdownEvent = this.MouseLBdownEvent;
			MouseLBdownEventHandler obj_Renamed;
			do
			{
				
				obj_Renamed = MouseLBdownEvent;
				MouseLBdownEventHandler value2 = (MouseLBdownEventHandler) System.Delegate.Combine(obj_Renamed, value);
				MouseLBdownEvent = System.Threading.Interlocked.CompareExchange<MouseLBdownEventHandler>(ref this.MouseLBdownEvent, value2, obj_Renamed);
				
			} while ((object) MouseLBdownEvent != (object) obj_Renamed);
			
		}
		remove
		{
			
			MouseLBdownEventHandler MouseLBdownEvent = this.MouseLBdownEvent;
			MouseLBdownEventHandler obj_Renamed;
			do
			{
				
				obj_Renamed = MouseLBdownEvent;
				MouseLBdownEventHandler value2 = (MouseLBdownEventHandler) System.Delegate.Remove(obj_Renamed, value);
				MouseLBdownEvent = System.Threading.Interlocked.CompareExchange<MouseLBdownEventHandler>(ref this.MouseLBdownEvent, value2, obj_Renamed);
				
			} while ((object) MouseLBdownEvent != (object) obj_Renamed);
			
		}
		
	}
	
	[field : System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)] private GripMovedEventHandler GripMovedEvent;
	
	/// <summary>
	/// Same lock-free add and remove scheme, for finished grip drags.
	/// </summary>
	public event GripMovedEventHandler GripMoved
	{
		
		add
		{
			
			GripMovedEventHandler GripMovedEvent = this.GripMovedEvent;
			GripMovedEventHandler obj_Renamed;
			do
			{
				
				obj_Renamed = GripMovedEvent;
				GripMovedEventHandler value2 = (GripMovedEventHandler) System.Delegate.Combine(obj_Renamed, value);
				GripMovedEvent = System.Threading.Interlocked.CompareExchange<GripMovedEventHandler>(ref this.GripMovedEvent, value2, obj_Renamed);
				
			} while ((object) GripMovedEvent != (object) obj_Renamed);
			
		}
		remove
		{
			
			GripMovedEventHandler GripMovedEvent = this.GripMovedEvent;
			GripMovedEventHandler obj_Renamed;
			do
			{
				
				obj_Renamed = GripMovedEvent;
				GripMovedEventHandler value2 = (GripMovedEventHandler) System.Delegate.Remove(obj_Renamed, value);
				GripMovedEvent = System.Threading.Interlocked.CompareExchange<GripMovedEventHandler>(ref this.GripMovedEvent, value2, obj_Renamed);
				
			} while ((object) GripMovedEvent != (object) obj_Renamed);
			
		}
		
	}
	
	/// <summary>
	/// Null until the first callback; each callback replaces the whole tuple, so a reader should
	/// copy it to a local before reading several items from it.
	/// </summary>
	public System.Tuple<double, double, System.IntPtr, int?, int?> MouseXY;
	
	public void CloseItDown()
	{
		
		// The GUIcommon handles keep their old values after this call; ResetGUI initialises the
		// engine again and replaces them.
		Lcad.Uninitialize(-1);
		
	}  //get rid of LCAD
	
	
	
	public void SetObjectColour(System.IntPtr hdl, string Colour)
	{
		

		// Handles reach callers as int values widened to IntPtr, so this narrowing gives back the
		// same number.
		int hLine = (int)hdl;
		// Passed by ref as the engine's string setter requires; only this parameter is passed, so
		// the caller's own variable is not touched.
		Lcad.PropPutStr(hLine, 3003, ref Colour);
		
	}  //sets object to Hex colour

	
	
	/// <summary>
	/// General handle-property setter: Prop is the engine property number, and both the entity and
	/// the value handle are narrowed to int.
	/// </summary>
	public void PutHandle(System.IntPtr hdl, int Prop, System.IntPtr Valu)
	{
		

		int hEnt = (int)hdl;
		int hValu = (int)Valu;
		Lcad.PropPutHandle(hEnt, Prop, hValu);
		
	}
	
	public int GetEntityID(System.IntPtr hdl)
	{
		
		// Returns an int entity number, unlike the IntPtr handles; GetEntbyID takes that int and
		// returns a handle.
		return Lcad.PropGetInt((int)hdl, 3001);
		
	}
	public System.IntPtr GetEntbyID(int ID)
	{
		
		return (System.IntPtr) Lcad.DrwGetEntByID(GUIcommon.hLcDrw, ID);
		
	}
		
	public void SaveLCAD(string sFile)
	{
		// sFile is passed by ref as the engine requires; it is the local parameter, so the
		// caller's string is not changed.
		Lcad.DrwSave(GUIcommon.hLcDrw, ref sFile, -1, 0);
		
	}  //saves drawing to LCAD format
	
	//------------------------Create Entities
	
	public int SetZoomWindow(double Xmin, double Ymin, double Xmax, double Ymax)
	{
		
		// The engine's return value is handed back unchanged.
		return Lcad.WndZoomRect(GUIcommon.hLcWnd, Xmin, Ymin, Xmax, Ymax);
		
	}
	
	public System.IntPtr AddLine(double X1, double Y1, double X2, double Y2)
	{
		
		// Every Add method writes into the model block whose handle ResetGUI stored in hBLock.
		int tempAddLine = Lcad.BlockAddLine(GUIcommon.hBLock, X1, Y1, X2, Y2);
		return (System.IntPtr) tempAddLine;
		
	}
	public System.IntPtr AddRectangle(double Xc, double Yc, double Width, double Height)
	{
		
		int tempAddRectangle = Lcad.BlockAddRect(GUIcommon.hBLock, Xc, Yc, Width, Height, 0.0, -1);
		return (System.IntPtr) tempAddRectangle;

		
	}
	public System.IntPtr AddText2(string Txt, double X, double Y, int Align = 0, double Ht = 0, double Scale = 1, double Rot = 0, double Obliq = 0)
	{
		
		// The defaults (height 0, scale 1, no rotation or oblique) are passed to the engine
		// unchanged.
		return (System.IntPtr) Lcad.BlockAddText2(GUIcommon.hBLock, ref Txt, X, Y, Align, Ht, Scale, Rot, Obliq);
		
	}
	public System.IntPtr PolylineAdd(int FitType, bool bClosed, bool bFilled)
	{
	
		// The booleans become engine flags as -1 for true and 0 for false; for example bClosed
		// true gives -(1) = -1.
		return (System.IntPtr) Lcad.BlockAddPolyline(GUIcommon.hBLock, FitType, -(bClosed==true ? 1: 0), -(bFilled==true ? 1: 0));
		
	}
	public System.IntPtr PolylineVertex(System.IntPtr hdl, System.IntPtr hVer, double X, double Y)
	{
		
		// Both the polyline handle from PolylineAdd and hVer are narrowed to int before the call.
		return (System.IntPtr) Lcad.PlineAddVer((int)(int)hdl, (int)(int)hVer, X, Y);
		
	}
	
	public System.IntPtr AddMtext(string txt, double x, double Y, double WrapWidth, int Align, double Rot, double Ht, double Wscale = 1)
	{
		
		// Align is an int, so a CTextAttachmentPoint such as AttachTopLeft must be cast before it
		// is passed.
		return (System.IntPtr) Lcad.BlockAddMText(GUIcommon.hBLock, ref txt, x, Y, WrapWidth, Align, Rot, Ht, Wscale);

		
	}
	public System.IntPtr AddCircle(double X, double Y, double Radius, bool bFilled = false)
	{
		
		// bFilled becomes -1 or 0 in the same way as the polyline flags.
		return (System.IntPtr) Lcad.BlockAddCircle(GUIcommon.hBLock, X, Y, Radius, -(bFilled == true ? 1: 0));
		
	}
	
	//------------------------Window set-up and events

	// The engine's callbacks are kept in fields so that they stay referenced while it holds them.
	private Lcad.F_MOUSEMOVE EventMouseMove;
	private Lcad.F_MOUSEDOWN EventMouseDown;
	private Lcad.F_GRIPMOVE EventGripMove;
	// The view kept by SaveCurrentWindow for RestoreWindow: left, bottom, right, top.
	private double ViewLeft, ViewBottom, ViewRight, ViewTop;
	
	/// <summary>
	/// Puts a drawing window on the host window's handle, with a new drawing and the profile's layers,
	/// and sets the GUIcommon handles and layer numbers.
	/// </summary>
	public void ResetGUI(System.IntPtr handle)
	{
		
		// Must come before every other Lcad call in this method.
		Lcad.Initialize();
		GUIcommon.hLcWnd = Lcad.CreateWindow(handle, 3, 0, GUIcommon.Hmenu, 100, 100);
		// Writes the host's client width and height into Wfrm and Hfrm by ref; the resize below
		// uses them.
		Lcad.GetClientSize(handle, ref GUIcommon.Wfrm, ref GUIcommon.Hfrm);
		// Places the engine window below the menu strip; for example, an 800x600 client area with
		// Hmenu 24 gives an 800x576 window at y 24. If Hmenu was never set it is 0, and the window
		// fills the client area.
		Lcad.WndResize(GUIcommon.hLcWnd, 0, GUIcommon.Hmenu, GUIcommon.Wfrm, GUIcommon.Hfrm - GUIcommon.Hmenu);
		GUIcommon.hLcDrw = Lcad.CreateDrawing();
		Lcad.DrwNew(GUIcommon.hLcDrw, "", GUIcommon.hLcWnd);
		int hView = Lcad.PropGetHandle(GUIcommon.hLcDrw, (int)Lcad.acProp.LC_DRW_PROP_HND_ACTIVEVIEW);
		// Turns fog off on the drawing's active view.
		Lcad.PropPutBool(hView, (int)Lcad.acProp.LC_VIEW_PROP_BOOL_FOG_ENABLE, false);
		// The model-space block: the target of every Add method and of ClearDrawing.
		GUIcommon.hBLock = Lcad.PropGetHandle(GUIcommon.hLcDrw, (int)Lcad.acProp.LC_DRW_PROP_HND_ENTS_MODEL);
		// Each layer's number is kept in GUIcommon so that SetToLayer can select it later.
		GUIcommon.lgnd = Lcad.DrwAddLayer(GUIcommon.hLcDrw, "ground", "red", 0, 5);
		GUIcommon.Lpole = Lcad.DrwAddLayer(GUIcommon.hLcDrw, "poles", "blue", 0, 30);
		GUIcommon.Lpole_thick = Lcad.DrwAddLayer(GUIcommon.hLcDrw, "poles_thick", "blue", 0, 30);
		Lcad.PropPutBool(GUIcommon.Lpole_thick, 1133, true); // plotted by layer
		GUIcommon.lPts = Lcad.DrwAddLayer(GUIcommon.hLcDrw, "pts", "blue", 0, 30);
		GUIcommon.LGrid = Lcad.DrwAddLayer(GUIcommon.hLcDrw, "grid", "green", 0, 5);
		GUIcommon.lNotes = Lcad.DrwAddLayer(GUIcommon.hLcDrw, "notes", "white", 0, 5);
		GUIcommon.lCCTLabels = Lcad.DrwAddLayer(GUIcommon.hLcDrw, "cctlabels", "white", 0, 5);
		GUIcommon.lObjects = Lcad.DrwAddLayer(GUIcommon.hLcDrw, "objects", "blue", 0, 30);
		GUIcommon.Lccts = Lcad.DrwAddLayer(GUIcommon.hLcDrw, "circuits", "green", 0, 5);
		GUIcommon.Lccts_thick = Lcad.DrwAddLayer(GUIcommon.hLcDrw, "circuits_thick", "green", 0, 5);
		// Same layer property as the one set for poles_thick.
		Lcad.PropPutBool(GUIcommon.Lccts_thick, 1133, true);
		string ByLayer = "ByLayer";
		// The value goes through a local variable because the engine takes the string by ref.
		Lcad.PropPutStr(GUIcommon.hLcDrw, (int)Lcad.acProp.LC_DRW_PROP_STR_CLAYER, ref ByLayer);
		
	}
	
	public int AddLineType(string Name, string Pattern)
	{
		
		return Lcad.DrwAddLinetype(GUIcommon.hLcDrw, Name, Pattern);
		
	}  //Pattern: dash lengths, negative for gaps, e.g. "5,-3"
	
	/// <summary>
	/// Hands the engine's mouse and grip events to this class, which sets MouseXY (X, Y, entity under
	/// the cursor or moved, then button and flags, or grip and drag state) and raises its events.
	/// </summary>
	public void LitecadHandlers()
	{
		
		// Until this runs, none of the three public events is raised, because only these callbacks
		// invoke them.
		EventMouseMove = new Lcad.F_MOUSEMOVE(ProcMouseMove);
		Lcad.OnEventMouseMove(EventMouseMove);
		EventMouseDown = new Lcad.F_MOUSEDOWN(ProcMouseDown);
		Lcad.OnEventMouseDown(EventMouseDown);
		EventGripMove = new Lcad.F_GRIPMOVE(ProcGripMove);
		Lcad.OnEventGripMove(EventGripMove);
		
	}
	
	private void ProcMouseMove(int hWnd, int Button, int Flags, int Xwin, int Ywin, double X, double Y)
	{
		
		// The hit test uses window pixels (Xwin, Ywin), while MouseXY keeps drawing coordinates
		// (X, Y); it runs on every move.
		MouseXY = System.Tuple.Create(X, Y, (System.IntPtr) Lcad.WndGetEntByPoint(hWnd, Xwin, Ywin), (int?) Button, (int?) Flags);
		MouseMovedEvent?.Invoke();
		
	}
	
	private void ProcMouseDown(int hWnd, int Button, int Flags, int Xwin, int Ywin, double X, double Y)
	{
		
		if (Button != 1) return; // left button only; 2 is the right one
		// Uses the same tuple layout as a mouse move.
		MouseXY = System.Tuple.Create(X, Y, (System.IntPtr) Lcad.WndGetEntByPoint(hWnd, Xwin, Ywin), (int?) Button, (int?) Flags);
		MouseLBdownEvent?.Invoke();
		
	}
	
	private void ProcGripMove(int hEnt, int iGrip, ref double X, ref double Y, ref double Angle, int bDrag)
	{
		
		// Raised once, when the drag ends (bDrag 0), not for every step of it.
		if (bDrag != 0) return;
		// Here Item4 is the grip index and Item5 is the drag flag, which is always 0 because of
		// the return above. X and Y are only read, so the engine gets them back unchanged.
		MouseXY = System.Tuple.Create(X, Y, (System.IntPtr) hEnt, (int?) iGrip, (int?) bDrag);
		GripMovedEvent?.Invoke();
		
	}
	
	public void SaveCurrentWindow()
	{
		
		// The active view is looked up on each call rather than cached.
		int hView = Lcad.PropGetHandle(GUIcommon.hLcDrw, (int)Lcad.acProp.LC_DRW_PROP_HND_ACTIVEVIEW);
		ViewLeft = Lcad.PropGetFloat(hView, (int)Lcad.acProp.LC_VIEW_PROP_DOUBLE_LEFT);
		ViewBottom = Lcad.PropGetFloat(hView, (int)Lcad.acProp.LC_VIEW_PROP_DOUBLE_BOTTOM);
		ViewRight = Lcad.PropGetFloat(hView, (int)Lcad.acProp.LC_VIEW_PROP_DOUBLE_RIGHT);
		ViewTop = Lcad.PropGetFloat(hView, (int)Lcad.acProp.LC_VIEW_PROP_DOUBLE_TOP);
		
	}
	
	public void RestoreWindow()
	{
		
		// A view never saved (all zero) zooms to the extents.
		SetZoomWindow(ViewLeft, ViewBottom, ViewRight, ViewTop);
		
	}
	
	public void UpdateGUI()
	{
		
		// Views are regenerated before the window is redrawn, so the redraw shows the current
		// entities.
		Lcad.DrwRegenViews(GUIcommon.hLcDrw, 0);
		Lcad.WndRedraw(GUIcommon.hLcWnd);
		
	}
	
	public void ClearDrawing()
	{
		
		// Erases every entity; the layers and line types stay.
		int hEnt = Lcad.BlockGetFirstEnt(GUIcommon.hBLock);
		// Stops when the engine returns 0 for the next entity; for an empty block the loop body
		// never runs.
		while (hEnt != 0)
		{
			Lcad.EntErase(hEnt, -1);
			hEnt = Lcad.BlockGetNextEnt(GUIcommon.hBLock, hEnt);
		}
		
	}
	
	public void MagnifierVisible(bool Visible)
	{
		
		// Shows or hides the window's magnifier.
		Lcad.PropPutBool(GUIcommon.hLcWnd, (int)Lcad.acProp.LC_WND_PROP_BOOL_MAGNIFIER, Visible);
		
	}
	
	public void NavigatorVisibility(bool Visible)
	{
		
		Lcad.PropPutBool(GUIcommon.hLcWnd, (int)Lcad.acProp.LC_WND_PROP_BOOL_NAVIGATOR, Visible);
		
	}  //the aerial view
	
	/// <summary>
	/// The delegates carry no arguments; handlers read the event's details from MouseXY.
	/// </summary>
	public delegate void GripMovedEventHandler();
	
	public delegate void MouseLBdownEventHandler();
	
	public delegate void MouseMovedEventHandler();
}
}
