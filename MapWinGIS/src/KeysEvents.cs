/*
 * Bridges COM connection-point events to .NET delegates. Each sink helper implements an outgoing
 * event interface, and each of its callbacks forwards to a stored delegate only when that delegate
 * is set. For table events, the event provider finds the connection point lazily on the first
 * handler added. Each added handler gets its own sink, which is registered with Advise, and the
 * returned cookie is stored in the sink so a later remove can Unadvise it. The sink list and
 * connection point are shared state, changed only under a Monitor lock on the provider, and both
 * are released once the last handler is removed.
 */
namespace MapWinGIS
{
	/// <summary>
	/// ClassInterfaceType.None exposes only the implemented event interface to COM, with no extra
	/// class interface, and FHidden keeps the type out of type-library browsers.
	/// </summary>
	[global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class _ITableEvents_SinkHelper : _ITableEvents
	{
		/// <summary>
		/// The single handler this sink forwards to; it stays null until the provider's add
		/// accessor assigns it after Advise.
		/// </summary>
		public _ITableEvents_OnUpdateJoinEventHandler m_OnUpdateJoinDelegate;

		/// <summary>
		/// Connection cookie returned by Advise; remove passes it to Unadvise to detach exactly
		/// this sink.
		/// </summary>
		public int m_dwCookie;

		/// <summary>
		/// Called by the COM source; with no delegate assigned the call is dropped.
		/// </summary>
		public void OnUpdateJoin(string Filename, string RecordID, string JoinField, Table JoinedTable)
		{
			if (m_OnUpdateJoinDelegate != null) this.m_OnUpdateJoinDelegate.Invoke(Filename, RecordID, JoinField, JoinedTable);
		}

		/// <summary>
		/// Internal so that only this assembly's providers create sinks; they always start with no
		/// handler and cookie 0.
		/// </summary>
		internal _ITableEvents_SinkHelper()
		{
			this.m_dwCookie = 0;
			this.m_OnUpdateJoinDelegate = null;
		}
	}

	internal sealed partial class _ITableEvents_EventProvider : _ITableEvents_Event, global::System.IDisposable
	{
		/// <summary>
		/// Set by the constructor from the COM object; Init asks it for the table-event connection
		/// point.
		/// </summary>
		private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// One sink per added handler, in add order. It is null before the first add and again
		/// after the last remove.
		/// </summary>
		private global::System.Collections.ArrayList m_aEventSinkHelpers;

		/// <summary>
		/// Null means not yet initialised or fully released; add tests it to decide whether Init
		/// must run.
		/// </summary>
		private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Runs under the add accessor's lock. It sets the connection point and a fresh sink list
		/// together, so the two are always initialised as a pair.
		/// </summary>
		private void Init()
		{
			global::System.Runtime.InteropServices.ComTypes.IConnectionPoint ConnectionPoint = null;
			// Interface id of the event interface requested from the container, built from a fixed
			// 16-byte array.
			global::System.Guid ITableEventsGUID = new global::System.Guid(new byte[]
			{
			244,
			141,
			236,
			148,
			20,
			102,
			240 - 182,
			70,
			182,
			34,
			246,
			89,
			19,
			191,
			129 + 23,
			222
			});
			// The ComTypes signature turns a failure HRESULT into an exception. In that case
			// m_ConnectionPoint stays null, and the next add runs Init again.
			this.m_ConnectionPointContainer.FindConnectionPoint(ref ITableEventsGUID, out ConnectionPoint);
			this.m_ConnectionPoint = (global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)ConnectionPoint;
			this.m_aEventSinkHelpers = new global::System.Collections.ArrayList();
		}

		/// <summary>
		/// Each add creates a new COM subscription rather than combining delegates. Adding the same
		/// handler twice gives two sinks, so each OnUpdateJoin call reaches it twice.
		/// </summary>
		public event _ITableEvents_OnUpdateJoinEventHandler OnUpdateJoin
		{
			add
			{
				// Locking on this serialises add and remove, so the sink list and connection point
				// never change concurrently.
				global::System.Threading.Monitor.Enter(this);
				try
				{
					// Runs on the first add and on any add after the last handler was removed,
					// since remove then nulls the connection point.
					if (this.m_ConnectionPoint == null) Init();
					_ITableEvents_SinkHelper TableEventsSink = new _ITableEvents_SinkHelper();
					int nCookie = 0;
					// Registers the sink with the COM source; the out cookie is its only handle
					// for Unadvise.
					m_ConnectionPoint.Advise(TableEventsSink, out nCookie);
					TableEventsSink.m_dwCookie = nCookie;
					// The delegate is stored after Advise, so a callback that arrives in between
					// finds null and is ignored.
					TableEventsSink.m_OnUpdateJoinDelegate = value;
					this.m_aEventSinkHelpers.Add(TableEventsSink);
				}
				finally
				{
					global::System.Threading.Monitor.Exit(this);
				}
			}
			remove
			{
				global::System.Threading.Monitor.Enter(this);
				try
				{
					// A null list means nothing has been added since creation or since the last
					// full release; removing then does nothing.
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						for (int i = 0; i < count; i++)
						{
							_ITableEvents_SinkHelper TableEventsSink = (_ITableEvents_SinkHelper)this.m_aEventSinkHelpers[i];
							// Delegate Equals compares target and method, so a handler that is
							// equal but separately created still matches. Only the first matching
							// sink is removed, because of the break.
							if (TableEventsSink.m_OnUpdateJoinDelegate != null && TableEventsSink.m_OnUpdateJoinDelegate.Equals(value))
							{
								// RemoveAt runs before Unadvise. If Unadvise throws, the sink is
								// already gone from the list, and the lock is still released by
								// finally.
								this.m_aEventSinkHelpers.RemoveAt(i);
								m_ConnectionPoint.Unadvise(TableEventsSink.m_dwCookie);
								// count is the size before RemoveAt, so count 1 means the list is
								// now empty. Example: one handler, count 1; after removal the
								// connection point is released and both fields are nulled, and the
								// next add calls Init again.
								if (count <= 1)
								{
									global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
									this.m_ConnectionPoint = null;
									this.m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
				finally
				{
					global::System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// A direct cast, so an object without IConnectionPointContainer throws
		/// InvalidCastException here. No connection point is fetched until the first add.
		/// </summary>
		public _ITableEvents_EventProvider(object container)
		{
			this.m_ConnectionPointContainer = (global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
		}

		/// <summary>
		/// Only suppresses finalisation. Advised sinks stay registered until their handlers are
		/// removed.
		/// </summary>
		public void Dispose()
		{
			global::System.GC.SuppressFinalize(this);
		}
	}

	/// <summary>
	/// Same COM visibility settings as the table sink: only the map event interface is exposed, and
	/// the type is hidden in type libraries.
	/// </summary>
	[global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class _DMapEvents_SinkHelper : _DMapEvents
	{
		/// <summary>
		/// Each delegate field below matches one callback of the same name. A sink forwards only
		/// the callbacks whose field has been assigned, so one sink can serve any subset of map
		/// events.
		/// </summary>
		public _DMapEvents_GridOpenedEventHandler m_GridOpenedDelegate;

		public _DMapEvents_DblClickEventHandler m_DblClickDelegate;

		public _DMapEvents_MouseDownEventHandler m_MouseDownDelegate;

		public _DMapEvents_MouseUpEventHandler m_MouseUpDelegate;

		public _DMapEvents_MouseMoveEventHandler m_MouseMoveDelegate;

		public _DMapEvents_FileDroppedEventHandler m_FileDroppedDelegate;

		public _DMapEvents_SelectBoxFinalEventHandler m_SelectBoxFinalDelegate;

		public _DMapEvents_SelectBoxDragEventHandler m_SelectBoxDragDelegate;

		public _DMapEvents_ExtentsChangedEventHandler m_ExtentsChangedDelegate;

		public _DMapEvents_MapStateEventHandler m_MapStateDelegate;

		public _DMapEvents_OnDrawBackBufferEventHandler m_OnDrawBackBufferDelegate;

		public _DMapEvents_ShapeHighlightedEventHandler m_ShapeHighlightedDelegate;

		public _DMapEvents_BeforeDrawingEventHandler m_BeforeDrawingDelegate;

		public _DMapEvents_AfterDrawingEventHandler m_AfterDrawingDelegate;

		public _DMapEvents_TilesLoadedEventHandler m_TilesLoadedDelegate;

		public _DMapEvents_MeasuringChangedEventHandler m_MeasuringChangedDelegate;

		public _DMapEvents_BeforeShapeEditEventHandler m_BeforeShapeEditDelegate;

		public _DMapEvents_ValidateShapeEventHandler m_ValidateShapeDelegate;

		public _DMapEvents_AfterShapeEditEventHandler m_AfterShapeEditDelegate;

		public _DMapEvents_ChooseLayerEventHandler m_ChooseLayerDelegate;

		public _DMapEvents_ShapeValidationFailedEventHandler m_ShapeValidationFailedDelegate;

		public _DMapEvents_BeforeDeleteShapeEventHandler m_BeforeDeleteShapeDelegate;

		public _DMapEvents_ProjectionChangedEventHandler m_ProjectionChangedDelegate;

		public _DMapEvents_UndoListChangedEventHandler m_UndoListChangedDelegate;

		public _DMapEvents_SelectionChangedEventHandler m_SelectionChangedDelegate;

		public _DMapEvents_ShapeIdentifiedEventHandler m_ShapeIdentifiedDelegate;

		public _DMapEvents_LayerProjectionIsEmptyEventHandler m_LayerProjectionIsEmptyDelegate;

		public _DMapEvents_ProjectionMismatchEventHandler m_ProjectionMismatchDelegate;

		public _DMapEvents_LayerReprojectedEventHandler m_LayerReprojectedDelegate;

		public _DMapEvents_LayerAddedEventHandler m_LayerAddedDelegate;

		public _DMapEvents_LayerRemovedEventHandler m_LayerRemovedDelegate;

		public _DMapEvents_BackgroundLoadingStartedEventHandler m_BackgroundLoadingStartedDelegate;

		public _DMapEvents_BackgroundLoadingFinishedEventHandler m_BackgroundLoadingFinishedDelegate;

		/// <summary>
		/// Cookie from Advise for this sink; one cookie covers all its callbacks, since the whole
		/// sink is registered at once.
		/// </summary>
		public int m_dwCookie;

		/// <summary>
		/// Every callback follows the same pattern: a null check, then a direct Invoke, so
		/// unassigned events are dropped silently.
		/// </summary>
		public void GridOpened(int layerHandle, string path, int sourceType, bool result)
		{
			if (m_GridOpenedDelegate != null) this.m_GridOpenedDelegate.Invoke(layerHandle, path, sourceType, result);
		}

		public void DblClick()
		{
			if (m_DblClickDelegate != null) this.m_DblClickDelegate.Invoke();
		}

		public void MouseDown(short Button, short shift, int x, int y)
		{
			if (m_MouseDownDelegate != null) this.m_MouseDownDelegate.Invoke(Button, shift, x, y);
		}

		public void MouseUp(short Button, short shift, int x, int y)
		{
			if (m_MouseUpDelegate != null) this.m_MouseUpDelegate.Invoke(Button, shift, x, y);
		}

		public void MouseMove(short Button, short shift, int x, int y)
		{
			if (m_MouseMoveDelegate != null) this.m_MouseMoveDelegate.Invoke(Button, shift, x, y);
		}

		public void FileDropped(string filename)
		{
			if (m_FileDroppedDelegate != null) this.m_FileDroppedDelegate.Invoke(filename);
		}

		public void SelectBoxFinal(int Left, int Right, int Top, int Bottom)
		{
			if (m_SelectBoxFinalDelegate != null) this.m_SelectBoxFinalDelegate.Invoke(Left, Right, Top, Bottom);
		}

		public void SelectBoxDrag(int Left, int Right, int Top, int Bottom)
		{
			if (m_SelectBoxDragDelegate != null) this.m_SelectBoxDragDelegate.Invoke(Left, Right, Top, Bottom);
		}

		public void ExtentsChanged()
		{
			if (m_ExtentsChangedDelegate != null) this.m_ExtentsChangedDelegate.Invoke();
		}

		public void MapState(int State)
		{
			if (m_MapStateDelegate != null) this.m_MapStateDelegate.Invoke(State);
		}

		public void OnDrawBackBuffer(int BufferHandle)
		{
			if (m_OnDrawBackBufferDelegate != null) this.m_OnDrawBackBufferDelegate.Invoke(BufferHandle);
		}

		public void ShapeHighlighted(int LayerHandle, int ShapeIndex)
		{
			if (m_ShapeHighlightedDelegate != null) this.m_ShapeHighlightedDelegate.Invoke(LayerHandle, ShapeIndex);
		}

		/// <summary>
		/// Handled is passed by ref, so a value the handler writes goes back to the COM caller.
		/// With no handler it keeps the caller's value.
		/// </summary>
		public void BeforeDrawing(int backBuffer, int hdcDraw, int width, int height, int offset, ref tkMwBoolean Handled)
		{
			if (m_BeforeDrawingDelegate != null) this.m_BeforeDrawingDelegate.Invoke(backBuffer, hdcDraw, width, height, offset, ref Handled);
		}

		public void AfterDrawing(int backBuffer, int hdcDraw, int width, int height, int offset, ref tkMwBoolean Handled)
		{
			if (m_AfterDrawingDelegate != null) this.m_AfterDrawingDelegate.Invoke(backBuffer, hdcDraw, width, height, offset, ref Handled);
		}

		public void TilesLoaded(bool cancel, string TileProviderName)
		{
			if (m_TilesLoadedDelegate != null) this.m_TilesLoadedDelegate.Invoke(cancel, TileProviderName);
		}

		public void MeasuringChanged(tkMeasuringAction action)
		{
			if (m_MeasuringChangedDelegate != null) this.m_MeasuringChangedDelegate.Invoke(action);
		}

		/// <summary>
		/// cancel is ref, so a handler can set it and veto the edit in the caller; with no delegate
		/// the caller's value is left unchanged.
		/// </summary>
		public void BeforeShapeEdit(int layerHandle, int shapeIndex, ref tkMwBoolean cancel)
		{
			if (m_BeforeShapeEditDelegate != null) this.m_BeforeShapeEditDelegate.Invoke(layerHandle, shapeIndex, ref cancel);
		}

		public void ValidateShape(int layerHandle, Shape shp, ref tkMwBoolean cancel)
		{
			if (m_ValidateShapeDelegate != null) this.m_ValidateShapeDelegate.Invoke(layerHandle, shp, ref cancel);
		}

		public void AfterShapeEdit(tkUndoOperation operation, int layerHandle, int shapeIndex)
		{
			if (m_AfterShapeEditDelegate != null) this.m_AfterShapeEditDelegate.Invoke(operation, layerHandle, shapeIndex);
		}

		/// <summary>
		/// LayerHandle is ref, so the handler chooses the layer by assigning it. Without a handler
		/// the caller keeps the value it passed in.
		/// </summary>
		public void ChooseLayer(double X, double Y, ref int LayerHandle)
		{
			if (m_ChooseLayerDelegate != null) this.m_ChooseLayerDelegate.Invoke(X, Y, ref LayerHandle);
		}

		public void ShapeValidationFailed(string Reason)
		{
			if (m_ShapeValidationFailedDelegate != null) this.m_ShapeValidationFailedDelegate.Invoke(Reason);
		}

		public void BeforeDeleteShape(tkDeleteTarget target, ref tkMwBoolean cancel)
		{
			if (m_BeforeDeleteShapeDelegate != null) this.m_BeforeDeleteShapeDelegate.Invoke(target, ref cancel);
		}

		public void ProjectionChanged()
		{
			if (m_ProjectionChangedDelegate != null) this.m_ProjectionChangedDelegate.Invoke();
		}

		public void UndoListChanged()
		{
			if (m_UndoListChangedDelegate != null) this.m_UndoListChangedDelegate.Invoke();
		}

		public void SelectionChanged(int LayerHandle)
		{
			if (m_SelectionChangedDelegate != null) this.m_SelectionChangedDelegate.Invoke(LayerHandle);
		}

		public void ShapeIdentified(int LayerHandle, int ShapeIndex, double X, double Y)
		{
			if (m_ShapeIdentifiedDelegate != null) this.m_ShapeIdentifiedDelegate.Invoke(LayerHandle, ShapeIndex, X, Y);
		}

		public void LayerProjectionIsEmpty(int LayerHandle, ref tkMwBoolean Cancel)
		{
			if (m_LayerProjectionIsEmptyDelegate != null) this.m_LayerProjectionIsEmptyDelegate.Invoke(LayerHandle, ref Cancel);
		}

		/// <summary>
		/// Both flags are ref, so one handler call can set either or both: Cancel and Reproject.
		/// </summary>
		public void ProjectionMismatch(int LayerHandle, ref tkMwBoolean Cancel, ref tkMwBoolean Reproject)
		{
			if (m_ProjectionMismatchDelegate != null) this.m_ProjectionMismatchDelegate.Invoke(LayerHandle, ref Cancel, ref Reproject);
		}

		public void LayerReprojected(int LayerHandle, bool Success)
		{
			if (m_LayerReprojectedDelegate != null) this.m_LayerReprojectedDelegate.Invoke(LayerHandle, Success);
		}

		public void LayerAdded(int LayerHandle)
		{
			if (m_LayerAddedDelegate != null) this.m_LayerAddedDelegate.Invoke(LayerHandle);
		}

		public void LayerRemoved(int Handle, bool AllLayersRemoved)
		{
			if (m_LayerRemovedDelegate != null) this.m_LayerRemovedDelegate.Invoke(Handle, AllLayersRemoved);
		}

		public void BackgroundLoadingStarted(int BufferSize, int MaxLoaders)
		{
			if (m_BackgroundLoadingStartedDelegate != null) this.m_BackgroundLoadingStartedDelegate.Invoke(BufferSize, MaxLoaders);
		}

		public void BackgroundLoadingFinished(int Total, int Loaded, int Failed, int Canceled)
		{
			if (m_BackgroundLoadingFinishedDelegate != null) this.m_BackgroundLoadingFinishedDelegate.Invoke(Total, Loaded, Failed, Canceled);
		}

		/// <summary>
		/// Internal, like the table sink. Every delegate starts null and the cookie starts at 0, so
		/// a new sink ignores all callbacks until fields are assigned.
		/// </summary>
		internal _DMapEvents_SinkHelper()
		{
			this.m_dwCookie = 0;
			this.m_GridOpenedDelegate = null;
			this.m_DblClickDelegate = null;
			this.m_MouseDownDelegate = null;
			this.m_MouseUpDelegate = null;
			this.m_MouseMoveDelegate = null;
			this.m_FileDroppedDelegate = null;
			this.m_SelectBoxFinalDelegate = null;
			this.m_SelectBoxDragDelegate = null;
			this.m_ExtentsChangedDelegate = null;
			this.m_MapStateDelegate = null;
			this.m_OnDrawBackBufferDelegate = null;
			this.m_ShapeHighlightedDelegate = null;
			this.m_BeforeDrawingDelegate = null;
			this.m_AfterDrawingDelegate = null;
			this.m_TilesLoadedDelegate = null;
			this.m_MeasuringChangedDelegate = null;
			this.m_BeforeShapeEditDelegate = null;
			this.m_ValidateShapeDelegate = null;
			this.m_AfterShapeEditDelegate = null;
			this.m_ChooseLayerDelegate = null;
			this.m_ShapeValidationFailedDelegate = null;
			this.m_BeforeDeleteShapeDelegate = null;
			this.m_ProjectionChangedDelegate = null;
			this.m_UndoListChangedDelegate = null;
			this.m_SelectionChangedDelegate = null;
			this.m_ShapeIdentifiedDelegate = null;
			this.m_LayerProjectionIsEmptyDelegate = null;
			this.m_ProjectionMismatchDelegate = null;
			this.m_LayerReprojectedDelegate = null;
			this.m_LayerAddedDelegate = null;
			this.m_LayerRemovedDelegate = null;
			this.m_BackgroundLoadingStartedDelegate = null;
			this.m_BackgroundLoadingFinishedDelegate = null;
		}
	}
}
