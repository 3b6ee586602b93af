' Draws georeferenced TIFF, PNG and JPEG images as a map layer. The constructor builds one
' RasterTile for each path. Each tile opens a decoder and works out the image's map extent and
' cell size from a world file or from the image's own metadata. The layer's full extent is the
' union of the tile extents. At draw time each tile's file is reopened through a BitmapImage,
' downscaled when it appears smaller than its pixel size, and only the pixel block under the area
' being redrawn is copied into a GDI+ bitmap and painted. When the map is rotated, the tiles are
' first composed into an unrotated off-screen bitmap, which is then rotated about the client
' centre and copied to the surface.
Imports System.Windows.Media.Imaging
Imports ESRI.ArcGIS.Mobile.Geometries
Imports System.IO

Namespace NORMENIA
Public Class RasterLayer
    Inherits ESRI.ArcGIS.Mobile.MapLayer

    ''' <summary>
    ''' Union of the extents of the tiles whose constructor did not throw. It starts as a new
    ''' Envelope and grows by Union with each loaded tile.
    ''' </summary>
    Private _fullExtent As Envelope
    ''' <summary>
    ''' When True, Trace shows the intermediate bitmaps of the rotated draw path in a maximized
    ''' modal window, and drawing halts until that window is closed.
    ''' </summary>
    Public DEBUG As Boolean = False

    ''' <summary>
    ''' Each path is loaded on its own. A tile whose constructor throws is reported in a message box
    ''' and skipped, so one bad file does not stop the rest. Only tiles that loaded reach
    ''' _rasterTiles and the full extent.
    ''' </summary>
    Public Sub New(ByVal rasterPaths As IEnumerable(Of String), ByVal mapSpatialReference As ESRI.ArcGIS.Mobile.SpatialReferences.SpatialReference)
        Me.SpatialReference = mapSpatialReference
        _fullExtent = New Envelope


        For Each rasterPath As String In rasterPaths
            Try
                Dim r As RasterTile = New RasterTile(rasterPath, mapSpatialReference)
                _fullExtent = _fullExtent.Union(r.Extent)

                _rasterTiles.Add(r)
            Catch ex As Exception
                ' The message language follows the UseFrench setting. Both texts carry the
                ' exception's message and stack trace.
                If Support.SettingsModule.Settings.UseFrench Then

                    MsgBox("Impossible de charger le raster: " + ex.Message + vbCrLf + ex.StackTrace, MsgBoxStyle.Information)
                Else
                    MsgBox("Error loading raster: " + ex.Message + vbCrLf + ex.StackTrace, MsgBoxStyle.Information)
                End If
            End Try

        Next

    End Sub
    Public Overrides ReadOnly Property FullExtent() As Envelope
        Get
            Return Me._fullExtent
        End Get
    End Property

    ''' <summary>
    ''' Writes every query name in the metadata block to the console, prefixed with the block's
    ''' location, followed by its value. Nested metadata blocks are walked recursively. Enumerable
    ''' values with more than 30 items are skipped so that large arrays do not flood the output.
    ''' </summary>
    Private Shared Sub Print(ByVal metadata As BitmapMetadata)
        For Each s As String In metadata
            Console.WriteLine(metadata.Location & s)

            Dim value As Object = metadata.GetQuery(s)
            If (TypeOf value Is BitmapMetadata) Then
                Print(CType(value, BitmapMetadata))
            ElseIf (TypeOf value Is String) Then
                Console.WriteLine(value.ToString())
            ElseIf (TypeOf value Is IEnumerable) Then
                If (value.Count > 30) Then
                    Continue For
                End If
                For Each inner As Object In CType(value, IEnumerable)
                    Console.WriteLine(inner.ToString())
                Next
            Else
                Console.WriteLine(value.ToString())
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces the layer's spatial reference after construction. The tiles keep the one they were
    ''' built with, and their extents are not recomputed.
    ''' </summary>
    Public Sub OverrideSpatialReference(ByVal spatialReference As ESRI.ArcGIS.Mobile.SpatialReferences.SpatialReference)
        Me.SpatialReference = spatialReference
    End Sub

    ''' <summary>
    ''' One image file together with its placement on the map. All values are set once in the
    ''' constructor and are read by the draw methods.
    ''' </summary>
    Private Class RasterTile
        Public ReadOnly FilePath As String
        ''' <summary>
        ''' This decoder is used only inside the constructor to read the frame size and metadata.
        ''' Drawing reopens the file from FilePath instead.
        ''' </summary>
        Public ReadOnly Decoder As BitmapDecoder
        Public ReadOnly Extent As Envelope
        Public ReadOnly PixelWidth As Int32
        Public ReadOnly PixelHeight As Int32
        ''' <summary>
        ''' These hold map units per image pixel. CellHeight is kept positive: the world file's
        ''' negative Y step has its sign flipped when it is read.
        ''' </summary>
        Public ReadOnly CellWidth As Double
        Public ReadOnly CellHeight As Double
        Public ReadOnly SpatialReference As ESRI.ArcGIS.Mobile.SpatialReferences.SpatialReference

        Public Sub New(ByVal rasterFilePath As String, ByVal mapSpatialReference As ESRI.ArcGIS.Mobile.SpatialReferences.SpatialReference)
            Me.FilePath = rasterFilePath
            ' The lower-cased extension picks the decoder and the georeferencing source. An empty
            ' extension is treated as JPEG. Any other extension leaves the tile without a decoder,
            ' extent or cell size.
            Dim ext As String = Path.GetExtension(rasterFilePath).ToLower
            Select Case ext
                Case ".tif", ".tiff"
                    Decoder = New TiffBitmapDecoder(New Uri(rasterFilePath), BitmapCreateOptions.None, BitmapCacheOption.None)
                    Dim frame As BitmapFrame = Decoder.Frames(0)
                    Me.PixelWidth = frame.PixelWidth
                    Me.PixelHeight = frame.PixelHeight
                    ' TIFF tiles take the map's spatial reference unchanged, whereas PNG and JPEG
                    ' tiles read their own from a sidecar file.
                    Me.SpatialReference = mapSpatialReference

                    ' A .ttw world file with the same base name as the image is used when it
                    ' exists. Embedded metadata is read only when it does not.
                    Dim projectionFilePath As String = Path.ChangeExtension(rasterFilePath, ".ttw")

                    If File.Exists(projectionFilePath) Then
                        Dim parameters As List(Of String) = File.ReadAllLines(projectionFilePath).ToList

                        Me.CellWidth = Double.Parse(parameters(0), System.Globalization.CultureInfo.InvariantCulture)
                        Me.CellHeight = Double.Parse(parameters(3), System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.CultureInfo.InvariantCulture) * -1
                        ' The half-cell shifts move from the centre of the upper-left pixel to its
                        ' outer edge.
                        Dim minX As Double = Double.Parse(parameters(4), System.Globalization.CultureInfo.InvariantCulture) - (Me.CellWidth * 0.5)
                        Dim maxX As Double = minX + (Me.PixelWidth + 1) * Me.CellWidth
                        Dim maxY As Double = Double.Parse(parameters(5), System.Globalization.CultureInfo.InvariantCulture) + (Me.CellHeight * 0.5)
                        Dim minY As Double = maxY - (Me.PixelHeight + 1) * Me.CellHeight
                        Me.Extent = New Envelope(minX, minY, maxX, maxY)
                    Else
                        ' Without a world file, the cell size and tie point come from two metadata
                        ' queries. The first must give at least two values, X size then Y size,
                        ' and its Y value is used as is. The second must give at least six, and
                        ' indexes 3 and 4 serve as the map X and Y of the upper-left pixel. Too
                        ' few values throw.
                        Dim pixelScale As Double() = CType(CType(Decoder.Frames(0).Metadata, BitmapMetadata).GetQuery(""), Double())
                        If pixelScale.Count < 2 Then Throw New ApplicationException("")
                        Me.CellWidth = pixelScale(0)
                        Me.CellHeight = pixelScale(1)
                        Dim tiePoint As Double() = CType(CType(Decoder.Frames(0).Metadata, BitmapMetadata).GetQuery(""), Double())
                        If tiePoint.Count < 6 Then Throw New ApplicationException("")
                        Dim minX As Double = tiePoint(3) - (Me.CellWidth * 0.5)
                        Dim maxX As Double = minX + (Me.PixelWidth + 1) * Me.CellWidth
                        Dim maxY As Double = tiePoint(4) + (Me.CellHeight * 0.5)
                        Dim minY As Double = maxY - (Me.PixelHeight + 1) * Me.CellHeight
                        Me.Extent = New Envelope(minX, minY, maxX, maxY)
                    End If
                Case ".png"
                    Decoder = New PngBitmapDecoder(New Uri(rasterFilePath), BitmapCreateOptions.None, BitmapCacheOption.None)
                    Dim frame As BitmapFrame = Decoder.Frames(0)
                    Me.PixelWidth = frame.PixelWidth
                    Me.PixelHeight = frame.PixelHeight

                    ' The sidecar's name is the full image file name with .xmp appended, so
                    ' image.png pairs with image.png.xmp. The world file, in contrast, replaces
                    ' the extension.
                    Dim imageParam As String = rasterFilePath + ".xmp"


                    If File.Exists(imageParam) = False Then Throw New ApplicationException("No projection file found.")
                    Dim xmlImage As New Xml.XmlDocument()
                    ' With no resolver, Load does not fetch external DTDs or entities that the
                    ' sidecar refers to.
                    xmlImage.XmlResolver = Nothing
                    xmlImage.Load(imageParam)
                    ' The text content of the rdf:RDF element under the x:xmpmeta root is passed
                    ' whole to SpatialReference.Create. If either element is missing, Item returns
                    ' Nothing and reading InnerText throws, which the layer constructor then
                    ' reports.
                    Dim inside As String = CType(xmlImage.Item("x:xmpmeta").Item("rdf:RDF"), Xml.XmlElement).InnerText

                    Me.SpatialReference = ESRI.ArcGIS.Mobile.SpatialReferences.SpatialReference.Create(inside)


                    Dim projectionFilePath As String = Path.ChangeExtension(rasterFilePath, ".pgw")


                    ' A PNG needs both the .xmp sidecar and a .pgw world file. If either is
                    ' missing, loading throws.
                    If File.Exists(projectionFilePath) = False Then Throw New ApplicationException("No projection file found.")
                    Dim parameters As List(Of String) = File.ReadAllLines(projectionFilePath).ToList

                    Me.CellWidth = Double.Parse(parameters(0), System.Globalization.CultureInfo.InvariantCulture)
                    Me.CellHeight = Double.Parse(parameters(3), System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.CultureInfo.InvariantCulture) * -1
                    Dim minX As Double = Double.Parse(parameters(4), System.Globalization.CultureInfo.InvariantCulture) - (Me.CellWidth * 0.5)
                    Dim maxX As Double = minX + (Me.PixelWidth + 1) * Me.CellWidth
                    Dim maxY As Double = Double.Parse(parameters(5), System.Globalization.CultureInfo.InvariantCulture) + (Me.CellHeight * 0.5)
                    Dim minY As Double = maxY - (Me.PixelHeight + 1) * Me.CellHeight
                    Me.Extent = New Envelope(minX, minY, maxX, maxY)

                ' This branch follows the same steps as PNG, but it uses the JPEG decoder and a
                ' .jgw world file.
                Case ".jpg", ""
                    Decoder = New JpegBitmapDecoder(New Uri(rasterFilePath), BitmapCreateOptions.None, BitmapCacheOption.None)
                    Dim frame As BitmapFrame = Decoder.Frames(0)
                    Me.PixelWidth = frame.PixelWidth
                    Me.PixelHeight = frame.PixelHeight

                    Dim imageParam As String = rasterFilePath + ".xmp"


                    If File.Exists(imageParam) = False Then Throw New ApplicationException("No projection file found.")
                    Dim xmlImage As New Xml.XmlDocument()
                    xmlImage.XmlResolver = Nothing
                    xmlImage.Load(imageParam)
                    Dim inside As String = CType(xmlImage.Item("x:xmpmeta").Item("rdf:RDF"), Xml.XmlElement).InnerText

                    Me.SpatialReference = ESRI.ArcGIS.Mobile.SpatialReferences.SpatialReference.Create(inside)


                    Dim projectionFilePath As String = Path.ChangeExtension(rasterFilePath, ".jgw")

                    If File.Exists(projectionFilePath) = False Then Throw New ApplicationException("No projection file found.")
                    Dim parameters As List(Of String) = File.ReadAllLines(projectionFilePath).ToList

                    Me.CellWidth = Double.Parse(parameters(0), System.Globalization.CultureInfo.InvariantCulture)
                    Me.CellHeight = Double.Parse(parameters(3), System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.CultureInfo.InvariantCulture) * -1
                    Dim minX As Double = Double.Parse(parameters(4), System.Globalization.CultureInfo.InvariantCulture) - (Me.CellWidth * 0.5)
                    Dim maxX As Double = minX + (Me.PixelWidth + 1) * Me.CellWidth
                    Dim maxY As Double = Double.Parse(parameters(5), System.Globalization.CultureInfo.InvariantCulture) + (Me.CellHeight * 0.5)
                    Dim minY As Double = maxY - (Me.PixelHeight + 1) * Me.CellHeight
                    Me.Extent = New Envelope(minX, minY, maxX, maxY)
                ' Unknown extensions return without throwing, so the layer constructor still adds
                ' this tile and unions its unset extent.
                Case Else
                    Exit Sub
            End Select
        End Sub
    End Class

    ''' <summary>
    ''' Any exception from drawing is caught and discarded. A tile that fails to decode therefore
    ''' leaves its area unpainted, and the error does not propagate out of the map's draw.
    ''' </summary>
    Protected Overrides Sub Draw(ByVal mapSurface As ESRI.ArcGIS.Mobile.MapSurface)
        Try
            Me.InternalDraw2(mapSurface)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Picks the plain path when the map is unrotated and the off-screen rotation path otherwise.
    ''' DrawingCanceled is checked before each tile so that a cancelled draw stops early.
    ''' </summary>
    Private Sub InternalDraw2(ByVal mapSurface As ESRI.ArcGIS.Mobile.MapSurface)
        If mapSurface.DrawingCanceled Then Exit Sub

        ' These settings favour speed over quality and stay on the surface's Graphics for all
        ' later drawing.
        mapSurface.Graphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed
        mapSurface.Graphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Low
        mapSurface.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None

        If mapSurface.Map.RotationAngle = 0 Then

            ' Tiles are drawn in list order, so where tiles overlap, the later tile paints over
            ' the earlier one.
            For Each rasterTile As RasterTile In _rasterTiles

                If mapSurface.DrawingCanceled Then Exit Sub

                ' Each non-empty redraw rectangle is handled separately. A tile that touches
                ' several rectangles is decoded once for each of them.
                For Each redrawRect As Rectangle In mapSurface.Map.GetRedrawRectangles

                    If redrawRect.IsEmpty Then Continue For

                    Me.DrawTile(rasterTile, mapSurface, redrawRect)

                Next

            Next

        Else

            ' drawing when rotation angle is active
            Dim extentRectangle As Rectangle = mapSurface.Map.ToClient(mapSurface.Map.RotatedExtent)
            ' The segment bitmap covers the rotated extent in client pixels. Its origin is that
            ' extent's upper-left corner, which DrawTileRotated subtracts when placing tiles.
            Using segmentBitmap As New Bitmap(extentRectangle.Width, extentRectangle.Height)
                Using segmentGraphics As Graphics = Graphics.FromImage(segmentBitmap)

                    ' A white background shows wherever no tile covers the segment.
                    segmentGraphics.Clear(Color.White)

                    If mapSurface.DrawingCanceled Then Exit Sub

                    Dim itemDrawn As Boolean = False
                    For Each rasterTile As RasterTile In _rasterTiles

                        If mapSurface.DrawingCanceled Then Exit Sub

                        ' Or is used rather than OrElse so that DrawTileRotated still runs for
                        ' every tile after one has returned True.
                        itemDrawn = itemDrawn Or Me.DrawTileRotated(rasterTile, mapSurface, segmentGraphics)

                    Next
                    ' When no tile intersected the rotated extent, the surface is left untouched.
                    If itemDrawn = False Then Exit Sub

                    Me.Trace(segmentBitmap)

                    Using rotatedBitmap As New Bitmap(mapSurface.ClientRectangle.Width, mapSurface.ClientRectangle.Height)

                        Using rotatedGraphics As Graphics = Graphics.FromImage(rotatedBitmap)

                            Dim matrix As New System.Drawing.Drawing2D.Matrix

                            ' The composed segment is rotated by the map's rotation angle in
                            ' degrees about the centre of a client-sized bitmap. It is drawn at
                            ' the rotated extent's client position, so the rotation maps it onto
                            ' the visible view.
                            matrix.RotateAt(CType(mapSurface.Map.RotationAngle, Single), New System.Drawing.Point(CInt(rotatedBitmap.Width / 2), CInt(rotatedBitmap.Height / 2)))
                            rotatedGraphics.Transform = matrix
                            rotatedGraphics.DrawImage(segmentBitmap, extentRectangle.X, extentRectangle.Y, segmentBitmap.Width, segmentBitmap.Height)
                        End Using

                        Me.Trace(rotatedBitmap)

                        For Each redrawRect As Rectangle In mapSurface.Map.GetRedrawRectangles

                            If redrawRect.IsEmpty Then Continue For

                            ' The same rectangle serves as source and destination, so only the
                            ' invalidated parts of the rotated image are copied, each at its own
                            ' position.
                            mapSurface.Graphics.DrawImage(rotatedBitmap, redrawRect, redrawRect, GraphicsUnit.Pixel)

                        Next

                    End Using

                End Using

            End Using
        End If
    End Sub

    ''' <summary>
    ''' Paints the part of one tile that falls inside one redraw rectangle. It maps the clipped
    ''' client area back to pixel indexes of a decoded image and copies only that block.
    ''' </summary>
    Private Sub DrawTile(ByVal rasterTile As RasterTile, ByVal mapSurface As ESRI.ArcGIS.Mobile.MapSurface, ByVal redrawRectangle As Rectangle)
        Dim extentRectangle As Rectangle = mapSurface.Map.ToClient(rasterTile.Extent)
        Dim checkSize As Rectangle = mapSurface.Map.ToClient(rasterTile.Extent)

        ' When the tile and the redraw area do not overlap, Intersect leaves a zero-sized
        ' rectangle, which the next check catches.
        checkSize.Intersect(redrawRectangle)

        If checkSize.Width = 0 OrElse checkSize.Height = 0 Then Exit Sub

        Dim imageSource As New BitmapImage
        imageSource.BeginInit()
        imageSource.CacheOption = BitmapCacheOption.None
        Dim xTileCount As Integer
        Dim yTileCount As Integer

        ' When the tile appears smaller than its pixel size in both directions, it is decoded
        ' directly at its on-screen size, so one decoded pixel is about one client pixel. Example:
        ' a 1000x800 image shown at 250x200 is decoded at 250x200. If either side is shown larger,
        ' the image is decoded at full size instead.
        If extentRectangle.Height < rasterTile.PixelHeight AndAlso extentRectangle.Width < rasterTile.PixelWidth Then ' Load the Low Res Version

            imageSource.DecodePixelWidth = extentRectangle.Width
            imageSource.DecodePixelHeight = extentRectangle.Height

            imageSource.UriSource = New Uri(rasterTile.FilePath)
            imageSource.EndInit()
            imageSource.Freeze()

            xTileCount = extentRectangle.Width
            yTileCount = extentRectangle.Height

        Else ' Load the Large size version

            imageSource.UriSource = New Uri(rasterTile.FilePath)
            imageSource.EndInit()
            imageSource.Freeze()

            xTileCount = imageSource.PixelWidth
            yTileCount = imageSource.PixelHeight

        End If

        If mapSurface.DrawingCanceled Then Exit Sub

        ' These offsets of the clipped area are measured in client pixels from the tile's
        ' upper-left corner on screen.
        Dim startX As Int32 = checkSize.Left - extentRectangle.Left
        Dim endX As Int32 = startX + checkSize.Width
        Dim startY As Int32 = checkSize.Top - extentRectangle.Top
        Dim endY As Int32 = startY + checkSize.Height
        ' This gives the map size of one decoded pixel. Example: with a cell width of 2, 1000
        ' pixels and a decode width of 250, cellWidth is 2*(1000/250)=8. At full size the ratio is
        ' 1 and the tile's own cell size is kept.
        Dim cellWidth As Double = rasterTile.CellWidth * (rasterTile.PixelWidth / xTileCount)
        Dim cellHeight As Double = rasterTile.CellHeight * (rasterTile.PixelHeight / yTileCount)

        ' ToMap turns a client pixel distance into map units, and dividing by the decoded cell
        ' size gives a pixel index. Example: if ToMap(50) is 400 and cellWidth is 8, then
        ' xStartIndex is 50. End indexes round up and are clamped to the decoded size so that the
        ' copy stays inside the image.
        Dim xStartIndex As Int32 = CType(Math.Floor(mapSurface.Map.ToMap(startX) / cellWidth), Int32)
        Dim xEndIndex As Int32 = CType(Math.Round(System.Math.Min(xTileCount, Math.Ceiling(mapSurface.Map.ToMap(endX) / cellWidth))), Int32)
        Dim yStartIndex As Int32 = CType(Math.Floor(mapSurface.Map.ToMap(startY) / cellHeight), Int32)
        Dim yEndIndex As Int32 = CType(Math.Round(System.Math.Min(yTileCount, Math.Ceiling(mapSurface.Map.ToMap(endY) / cellHeight))), Int32)

        Dim width As Int32 = xEndIndex - xStartIndex
        Dim height As Int32 = yEndIndex - yStartIndex
        ' Returns early when the clipped area covers no whole decoded pixel.
        If width = 0 Or height = 0 Then
            Exit Sub
        End If

        ' the location and size of the partial bitmap on the client
        Dim extentPartialBitmapRectangle As New Rectangle(checkSize.Left, checkSize.Top, _
                                                         If(imageSource.DecodePixelWidth = 0, mapSurface.Map.ToClient(width * cellWidth) + 1, width), _
                                                         If(imageSource.DecodePixelHeight = 0, mapSurface.Map.ToClient(height * cellHeight) + 1, height))

        ' the location and size of the part of the partial bitmap to draw to the client
        Dim partialSourceRectangle As New System.Windows.Int32Rect(xStartIndex, yStartIndex, width, height)

        Dim bitmapFormat As System.Drawing.Imaging.PixelFormat
        If imageSource.Format.BitsPerPixel = 32 Then
            bitmapFormat = System.Drawing.Imaging.PixelFormat.Format32bppArgb
        Else
            bitmapFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
        End If

        Using partialBitmap As New Bitmap(width, height, bitmapFormat)

            Dim partialData As System.Drawing.Imaging.BitmapData = partialBitmap.LockBits(New Rectangle(System.Drawing.Point.Empty, partialBitmap.Size), System.Drawing.Imaging.ImageLockMode.WriteOnly, bitmapFormat)
            ' The buffer size passed to CopyPixels is height times stride, matching the locked
            ' GDI+ bitmap row for row. UnlockBits must run before the bitmap is drawn.
            imageSource.CopyPixels(partialSourceRectangle, partialData.Scan0, partialData.Height * partialData.Stride, partialData.Stride)
            partialBitmap.UnlockBits(partialData)

            ' The copied block is stretched onto the destination rectangle. That rectangle is 1:1
            ' when the image was decoded at screen size, and converted to client pixels plus one
            ' when it was decoded at full size.
            mapSurface.Graphics.DrawImage(partialBitmap, extentPartialBitmapRectangle, New Rectangle(0, 0, width, height), GraphicsUnit.Pixel)
        End Using

    End Sub

    ''' <summary>
    ''' Does nothing unless DEBUG is set. Otherwise it blocks in a maximized modal window showing
    ''' the bitmap, scaled to fit, until the user closes it.
    ''' </summary>
    Private Sub Trace(ByVal bitmap As Bitmap)
        If DEBUG = False Then Exit Sub
        Dim frm As New Form
        frm.BackColor = Color.Black
        Dim pb As New PictureBox
        pb.Dock = DockStyle.Fill
        pb.Image = bitmap
        pb.SizeMode = PictureBoxSizeMode.Zoom
        frm.Controls.Add(pb)
        frm.WindowState = FormWindowState.Maximized
        Dim result As DialogResult = frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Draws one tile into the unrotated segment bitmap and returns True only when pixels were
    ''' copied. It places the tile from its map centre rather than through ToClient of its extent,
    ''' and it clips against the whole rotated extent instead of the redraw rectangles.
    ''' </summary>
    Private Function DrawTileRotated(ByVal rasterTile As RasterTile, ByVal mapSurface As ESRI.ArcGIS.Mobile.MapSurface, ByVal targetGraphics As Graphics) As Boolean

        Dim ev As Envelope = Me.Map.RotatedExtent
        Dim clientRectangle As Rectangle = mapSurface.Map.ToClient(ev)
        Dim mapCenter As Coordinate = rasterTile.Extent.Center
        Dim clientWidth As Int32 = mapSurface.Map.ToClient(rasterTile.Extent.Width)
        Dim clientHeight As Int32 = mapSurface.Map.ToClient(rasterTile.Extent.Height)
        ' The tile centre is measured from the upper-left corner of Map.Extent. Y is taken down
        ' from YMax because client Y grows downward.
        Dim clientX As Int32 = mapSurface.Map.ToClient(mapCenter.X - Me.Map.Extent.XMin)
        Dim clientY As Int32 = mapSurface.Map.ToClient(Me.Map.Extent.YMax - mapCenter.Y)
        Dim extentLocationPoint As New System.Drawing.Point(clientX, clientY)
        ' This shifts the point by half the tile's client size to move from the tile centre to its
        ' upper-left corner.
        extentLocationPoint.Offset(CInt(-clientWidth / 2), CInt(-clientHeight / 2))
        Dim extentRectangle As New Rectangle(extentLocationPoint, New System.Drawing.Size(clientWidth, clientHeight))


        Dim checkSize As New Rectangle(extentLocationPoint, New System.Drawing.Size(clientWidth, clientHeight))

        ' The tile is clipped to the rotated extent's client rectangle, which is the area the
        ' segment bitmap covers.
        checkSize.Intersect(clientRectangle)

        If checkSize.Width = 0 OrElse checkSize.Height = 0 Then Return False

        Dim imageSource As New BitmapImage
        imageSource.BeginInit()
        imageSource.CacheOption = BitmapCacheOption.None
        Dim xTileCount As Integer
        Dim yTileCount As Integer

        ' This uses the same choice of decode size as DrawTile, but it is based on the tile's
        ' width and height converted to client pixels.
        If clientHeight < rasterTile.PixelHeight AndAlso clientWidth < rasterTile.PixelWidth Then ' Load the Low Res Version

            imageSource.DecodePixelWidth = clientWidth
            imageSource.DecodePixelHeight = clientHeight

            imageSource.UriSource = New Uri(rasterTile.FilePath)
            imageSource.EndInit()
            imageSource.Freeze()

            xTileCount = clientWidth
            yTileCount = clientHeight

        Else ' Load the Large size version

            imageSource.UriSource = New Uri(rasterTile.FilePath)
            imageSource.EndInit()
            imageSource.Freeze()

            xTileCount = imageSource.PixelWidth
            yTileCount = imageSource.PixelHeight

        End If

        If mapSurface.DrawingCanceled Then Return False

        Dim startX As Int32 = checkSize.Left - extentRectangle.Left
        Dim endX As Int32 = startX + checkSize.Width
        Dim startY As Int32 = checkSize.Top - extentRectangle.Top
        Dim endY As Int32 = startY + checkSize.Height
        Dim cellWidth As Double = rasterTile.CellWidth * (rasterTile.PixelWidth / xTileCount)
        Dim cellHeight As Double = rasterTile.CellHeight * (rasterTile.PixelHeight / yTileCount)

        Dim xStartIndex As Int32 = CType(Math.Floor(mapSurface.Map.ToMap(startX) / cellWidth), Int32)
        Dim xEndIndex As Int32 = CType(Math.Round(System.Math.Min(xTileCount, Math.Ceiling(mapSurface.Map.ToMap(endX) / cellWidth))), Int32)
        Dim yStartIndex As Int32 = CType(Math.Floor(mapSurface.Map.ToMap(startY) / cellHeight), Int32)
        Dim yEndIndex As Int32 = CType(Math.Round(System.Math.Min(yTileCount, Math.Ceiling(mapSurface.Map.ToMap(endY) / cellHeight))), Int32)

        Dim width As Int32 = xEndIndex - xStartIndex
        Dim height As Int32 = yEndIndex - yStartIndex
        Dim diffX As Int32 = mapSurface.Map.ToClient(Me.Map.Extent).Width - extentRectangle.Width
        Dim diffY As Int32 = mapSurface.Map.ToClient(Me.Map.Extent).Height - extentRectangle.Height

        If width = 0 Or height = 0 Then
            Return False
        End If

        ' the location and size of the partial bitmap in the segment bitmap, whose origin is the
        ' rotated extent's upper-left corner
        Dim extentPartialBitmapRectangle As New Rectangle(checkSize.Left - clientRectangle.X, checkSize.Top - clientRectangle.Y, _
                                                         mapSurface.Map.ToClient(width * cellWidth), mapSurface.Map.ToClient(height * cellHeight))

        ' the location and size of the part of the partial bitmap to draw to the client
        Dim partialSourceRectangle As New System.Windows.Int32Rect(xStartIndex, yStartIndex, width, height)

        ' As in DrawTile, the GDI+ format has the source's bytes per pixel, as CopyPixels copies raw bytes.
        Dim bitmapFormat As System.Drawing.Imaging.PixelFormat = If(imageSource.Format.BitsPerPixel = 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Using partialBitmap As New Bitmap(width, height, bitmapFormat)

            Dim partialData As System.Drawing.Imaging.BitmapData = partialBitmap.LockBits(New Rectangle(System.Drawing.Point.Empty, partialBitmap.Size), System.Drawing.Imaging.ImageLockMode.WriteOnly, bitmapFormat)
            imageSource.CopyPixels(partialSourceRectangle, partialData.Scan0, partialData.Height * partialData.Stride, partialData.Stride)
            partialBitmap.UnlockBits(partialData)

            Dim drawedClientRect As New Rectangle(checkSize.X, checkSize.Y, _
                                           mapSurface.Map.ToClient(width * cellWidth), mapSurface.Map.ToClient(height * cellHeight))
            targetGraphics.DrawImage(partialBitmap, extentPartialBitmapRectangle, New Rectangle(0, 0, width, height), GraphicsUnit.Pixel)
        End Using
        ' Returning True tells InternalDraw2 that the segment holds at least one tile, so it goes
        ' on to rotate and paint it.
        Return True

    End Function


    ''' <summary>
    ''' Holds the tiles that loaded, in the order their paths were given. Both draw paths walk this
    ''' list in that order.
    ''' </summary>
    Private _rasterTiles As New List(Of RasterTile)

End Class

End Namespace
