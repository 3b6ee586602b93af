// Stand-in for the interop types of the MapWinGIS COM library (namespace MapWinGIS) that part MapWinGIS's
// fragments (VectorClass, the _DMapEvents and _ITableEvents sink helpers and event providers) need to
// compile: IVector, Vector, _DMapEvents, _DMapEvents_Event, the 33 _DMapEvents_*EventHandler delegates,
// _ITableEvents, _ITableEvents_Event, _ITableEvents_OnUpdateJoinEventHandler, Table and the tk* enums.
// Written from the callers in MapWinGIS (signatures as its sink helpers declare them). Plain: no map
// control or table raises these events here, and nothing in NORMENIA uses them.
namespace MapWinGIS
{
    using System.Runtime.InteropServices;

    // Vector maths interface that VectorClass implements (DispIds 4-6 as in Interop.MapWinGIS.cs).
    public interface IVector
    {
        [DispId(4)] void Normalize();
        [DispId(5)] double Dot(Vector V);
        [DispId(6)] Vector CrossProduct(Vector V);
    }

    // Interface that VectorClass implements besides IVector.
    public interface Vector : IVector
    {
    }

    // Attribute table object passed by _ITableEvents.OnUpdateJoin; nothing reads it.
    public class Table
    {
    }

    // Enums passed by the map events; no caller names a member, so none is declared.
    public enum tkMwBoolean { }
    public enum tkMeasuringAction { }
    public enum tkUndoOperation { }
    public enum tkDeleteTarget { }

    // Source interface of the map control; _DMapEvents_SinkHelper implements it.
    [Guid("ABEA1545-08AB-4D5C-A594-D3017211EA95")]
    public interface _DMapEvents
    {
        void GridOpened(int layerHandle, string path, int sourceType, bool result);
        void DblClick();
        void MouseDown(short Button, short shift, int x, int y);
        void MouseUp(short Button, short shift, int x, int y);
        void MouseMove(short Button, short shift, int x, int y);
        void FileDropped(string filename);
        void SelectBoxFinal(int Left, int Right, int Top, int Bottom);
        void SelectBoxDrag(int Left, int Right, int Top, int Bottom);
        void ExtentsChanged();
        void MapState(int State);
        void OnDrawBackBuffer(int BufferHandle);
        void ShapeHighlighted(int LayerHandle, int ShapeIndex);
        void BeforeDrawing(int backBuffer, int hdcDraw, int width, int height, int offset, ref tkMwBoolean Handled);
        void AfterDrawing(int backBuffer, int hdcDraw, int width, int height, int offset, ref tkMwBoolean Handled);
        void TilesLoaded(bool cancel, string TileProviderName);
        void MeasuringChanged(tkMeasuringAction action);
        void BeforeShapeEdit(int layerHandle, int shapeIndex, ref tkMwBoolean cancel);
        void ValidateShape(int layerHandle, Shape shp, ref tkMwBoolean cancel);
        void AfterShapeEdit(tkUndoOperation operation, int layerHandle, int shapeIndex);
        void ChooseLayer(double X, double Y, ref int LayerHandle);
        void ShapeValidationFailed(string Reason);
        void BeforeDeleteShape(tkDeleteTarget target, ref tkMwBoolean cancel);
        void ProjectionChanged();
        void UndoListChanged();
        void SelectionChanged(int LayerHandle);
        void ShapeIdentified(int LayerHandle, int ShapeIndex, double X, double Y);
        void LayerProjectionIsEmpty(int LayerHandle, ref tkMwBoolean Cancel);
        void ProjectionMismatch(int LayerHandle, ref tkMwBoolean Cancel, ref tkMwBoolean Reproject);
        void LayerReprojected(int LayerHandle, bool Success);
        void LayerAdded(int LayerHandle);
        void LayerRemoved(int Handle, bool AllLayersRemoved);
        void BackgroundLoadingStarted(int BufferSize, int MaxLoaders);
        void BackgroundLoadingFinished(int Total, int Loaded, int Failed, int Canceled);
    }

    // The event interface that _DMapEvents_EventProvider names. Its add_X/remove_X methods are written in
    // the decompiled IL form, which C# cannot match to events, so this stand-in declares no member.
    public interface _DMapEvents_Event
    {
    }

    public delegate void _DMapEvents_GridOpenedEventHandler(int layerHandle, string path, int sourceType, bool result);
    public delegate void _DMapEvents_DblClickEventHandler();
    public delegate void _DMapEvents_MouseDownEventHandler(short Button, short shift, int x, int y);
    public delegate void _DMapEvents_MouseUpEventHandler(short Button, short shift, int x, int y);
    public delegate void _DMapEvents_MouseMoveEventHandler(short Button, short shift, int x, int y);
    public delegate void _DMapEvents_FileDroppedEventHandler(string filename);
    public delegate void _DMapEvents_SelectBoxFinalEventHandler(int Left, int Right, int Top, int Bottom);
    public delegate void _DMapEvents_SelectBoxDragEventHandler(int Left, int Right, int Top, int Bottom);
    public delegate void _DMapEvents_ExtentsChangedEventHandler();
    public delegate void _DMapEvents_MapStateEventHandler(int State);
    public delegate void _DMapEvents_OnDrawBackBufferEventHandler(int BufferHandle);
    public delegate void _DMapEvents_ShapeHighlightedEventHandler(int LayerHandle, int ShapeIndex);
    public delegate void _DMapEvents_BeforeDrawingEventHandler(int backBuffer, int hdcDraw, int width, int height, int offset, ref tkMwBoolean Handled);
    public delegate void _DMapEvents_AfterDrawingEventHandler(int backBuffer, int hdcDraw, int width, int height, int offset, ref tkMwBoolean Handled);
    public delegate void _DMapEvents_TilesLoadedEventHandler(bool cancel, string TileProviderName);
    public delegate void _DMapEvents_MeasuringChangedEventHandler(tkMeasuringAction action);
    public delegate void _DMapEvents_BeforeShapeEditEventHandler(int layerHandle, int shapeIndex, ref tkMwBoolean cancel);
    public delegate void _DMapEvents_ValidateShapeEventHandler(int layerHandle, Shape shp, ref tkMwBoolean cancel);
    public delegate void _DMapEvents_AfterShapeEditEventHandler(tkUndoOperation operation, int layerHandle, int shapeIndex);
    public delegate void _DMapEvents_ChooseLayerEventHandler(double X, double Y, ref int LayerHandle);
    public delegate void _DMapEvents_ShapeValidationFailedEventHandler(string Reason);
    public delegate void _DMapEvents_BeforeDeleteShapeEventHandler(tkDeleteTarget target, ref tkMwBoolean cancel);
    public delegate void _DMapEvents_ProjectionChangedEventHandler();
    public delegate void _DMapEvents_UndoListChangedEventHandler();
    public delegate void _DMapEvents_SelectionChangedEventHandler(int LayerHandle);
    public delegate void _DMapEvents_ShapeIdentifiedEventHandler(int LayerHandle, int ShapeIndex, double X, double Y);
    public delegate void _DMapEvents_LayerProjectionIsEmptyEventHandler(int LayerHandle, ref tkMwBoolean Cancel);
    public delegate void _DMapEvents_ProjectionMismatchEventHandler(int LayerHandle, ref tkMwBoolean Cancel, ref tkMwBoolean Reproject);
    public delegate void _DMapEvents_LayerReprojectedEventHandler(int LayerHandle, bool Success);
    public delegate void _DMapEvents_LayerAddedEventHandler(int LayerHandle);
    public delegate void _DMapEvents_LayerRemovedEventHandler(int Handle, bool AllLayersRemoved);
    public delegate void _DMapEvents_BackgroundLoadingStartedEventHandler(int BufferSize, int MaxLoaders);
    public delegate void _DMapEvents_BackgroundLoadingFinishedEventHandler(int Total, int Loaded, int Failed, int Canceled);

    // Source interface of the Table object; _ITableEvents_SinkHelper implements it.
    [Guid("94EC8DF4-6614-463A-B622-F65913BF98DE")]
    public interface _ITableEvents
    {
        void OnUpdateJoin(string Filename, string RecordID, string JoinField, Table JoinedTable);
    }

    public interface _ITableEvents_Event
    {
        event _ITableEvents_OnUpdateJoinEventHandler OnUpdateJoin;
    }

    public delegate void _ITableEvents_OnUpdateJoinEventHandler(string Filename, string RecordID, string JoinField, Table JoinedTable);
}
