using System;
using System.Collections.Generic;
using System.Linq;


namespace GUI
{
    using System = global::System;

public class clsGUI
{
	
	public void SetToLayer(int Layr)
	{
		
		// Layer is set on the drawing, so entities added afterwards go on this layer.
		Lcad.PropPutHandle(GUIcommon.hLcDrw, 511, Layr);
		
	}  //set current layer to this one
	
	
	public void ZoomExtents()
	{
		
		Lcad.WndExeCommand(GUIcommon.hLcWnd, 403, 0);
		
	}  //extents is on the toolbar
	public void EraseObject(int Hdl)
	{
		
		Lcad.EntErase(Hdl, -1);
		
	}   //remove Ent from drawing
	
	
	[field : System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)] private MouseMovedEventHandler MouseMovedEvent;
	
	public event MouseMovedEventHandler MouseMoved
	{
		
		add
		{
			
			// Read the current list once; each retry restarts from whatever the exchange returned.
			MouseMovedEventHandler MouseMovedEvent = this.MouseMovedEvent;
			MouseMovedEventHandler obj_Renamed;
			do
			{
				
				obj_Renamed = MouseMovedEvent;
				// Delegate.Combine returns a new list and never changes the one read, so a list
				// another thread already holds stays valid.
				MouseMovedEventHandler value2 = (MouseMovedEventHandler) System.Delegate.Combine(obj_Renamed, value);
				// Lock-free add: if another thread swapped the list after it was read, the
				// exchange returns that newer list and the loop retries, so no handler is lost.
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
				// Removing a handler that was never added leaves the list unchanged and the loop
				// then ends after one pass.
				MouseMovedEventHandler value2 = (MouseMovedEventHandler) System.Delegate.Remove(obj_Renamed, value);
				MouseMovedEvent = System.Threading.Interlocked.CompareExchange<MouseMovedEventHandler>(ref this.MouseMovedEvent, value2, obj_Renamed);
				
			} while ((object) MouseMovedEvent != (object) obj_Renamed);
			
		}
		
	}
	
	[field : System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)] private MouseLBdownEventHandler MouseLBdownEvent;
	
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
	/// Holds two coordinates, a handle and two optional ints for the latest mouse position.
	/// </summary>
	public System.Tuple<double, double, System.IntPtr, int?, int?> MouseXY;
	
	public void CloseItDown()
	{
		
		// After this call the drawing and window handles in GUIcommon should not be used again.
		Lcad.Uninitialize(-1);
		
	}  //get rid of LCAD
	
	
	
	public void SetObjectColour(System.IntPtr hdl, string Colour)
	{
		

		// Engine handles are 32-bit ints, so the pointer is narrowed before the call; a value
		// above int range would overflow.
		int hLine = (int)hdl;
		Lcad.PropPutStr(hLine, 3003, ref Colour);
		
	}  //sets object to Hex colour

	
	
	public void PutHandle(System.IntPtr hdl, int Prop, System.IntPtr Valu)
	{
		

		// Both the entity and the value are narrowed to int handles the engine expects.
		int hEnt = (int)hdl;
		int hValu = (int)Valu;
		Lcad.PropPutHandle(hEnt, Prop, hValu);
		
	}
	
	public int GetEntityID(System.IntPtr hdl)
	{
		
		return Lcad.PropGetInt((int)hdl, 3001);
		
	}
	public System.IntPtr GetEntbyID(int ID)
	{
		
		// Looks up by the numeric ID read in GetEntityID, which can be kept while handles are not.
		return (System.IntPtr) Lcad.DrwGetEntByID(GUIcommon.hLcDrw, ID);
		
	}
		
	public void SaveLCAD(string sFile)
	{
		Lcad.DrwSave(GUIcommon.hLcDrw, ref sFile, -1, 0);
		
	}  //saves drawing to LCAD format
	
	//------------------------Create Entities
	
	public int SetZoomWindow(double Xmin, double Ymin, double Xmax, double Ymax)
	{
		
		return Lcad.WndZoomRect(GUIcommon.hLcWnd, Xmin, Ymin, Xmax, Ymax);
		
	}
	
	public System.IntPtr AddLine(double X1, double Y1, double X2, double Y2)
	{
		
		// All entity creators add to the shared block GUIcommon.hBLock, so it must be set before
		// any of them is called.
		int tempAddLine = Lcad.BlockAddLine(GUIcommon.hBLock, X1, Y1, X2, Y2);
		return (System.IntPtr) tempAddLine;
		
	}
	public System.IntPtr AddRectangle(double Xc, double Yc, double Width, double Height)
	{
		
		// Xc and Yc give the centre, so a 10 by 4 rectangle at (0,0) spans -5 to 5 in X.
		int tempAddRectangle = Lcad.BlockAddRect(GUIcommon.hBLock, Xc, Yc, Width, Height, 0.0, -1);
		return (System.IntPtr) tempAddRectangle;

		
	}
	public System.IntPtr AddText2(string Txt, double X, double Y, int Align, double Ht, double Scale, double Rot, double Obliq)
	{
		
		return (System.IntPtr) Lcad.BlockAddText2(GUIcommon.hBLock, ref Txt, X, Y, Align, Ht, Scale, Rot, Obliq);
		
	}
	public System.IntPtr PolylineAdd(int FitType, bool bClosed, bool bFilled)
	{
	
		// The engine takes true as -1 and false as 0, so each flag is negated after mapping it to
		// 1 or 0.
		return (System.IntPtr) Lcad.BlockAddPolyline(GUIcommon.hBLock, FitType, -(bClosed==true ? 1: 0), -(bFilled==true ? 1: 0));
		
	}
	/// <summary>
	/// Each vertex is appended to the polyline hdl; hVer is passed on to the engine along with the
	/// coordinates.
	/// </summary>
	public System.IntPtr PolylineVertex(System.IntPtr hdl, System.IntPtr hVer, double X, double Y)
	{
		
		return (System.IntPtr) Lcad.PlineAddVer((int)(int)hdl, (int)(int)hVer, X, Y);
		
	}
	
	public System.IntPtr AddMtext(string txt, double x, double Y, double WrapWidth, int Align, double Rot, double Ht, double Wscale)
	{
		
		return (System.IntPtr) Lcad.BlockAddMText(GUIcommon.hBLock, ref txt, x, Y, WrapWidth, Align, Rot, Ht, Wscale);

		
	}
	public System.IntPtr AddCircle(double X, double Y, double Radius, bool bFilled)
	{
		
		// The filled flag is passed as -1 or 0, the same as in PolylineAdd.
		return (System.IntPtr) Lcad.BlockAddCircle(GUIcommon.hBLock, X, Y, Radius, -(bFilled == true ? 1: 0));
		
	}
	
	public delegate void GripMovedEventHandler();
	
	public delegate void MouseLBdownEventHandler();
	
	public delegate void MouseMovedEventHandler();
}
}
