<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test puts a GraphSheet on a shown Form, as a host does, and reads what it shows.
''' </summary>
Public Class GraphSheetTests
    Implements IDisposable

    ''' <summary>
    ''' The host is 40 px wider and taller than the sheet, so the 200 by 160 sheet fits inside it
    ''' with nothing clipped.
    ''' </summary>
    Private ReadOnly host As New Form With {.ClientSize = New Size(240, 200)}
    ''' <summary>
    ''' Every pixel position the tests check is worked out from this 200 by 160 size and the scale
    ''' set in the constructor.
    ''' </summary>
    Private ReadOnly sheet As New GraphSheet With {.Size = New Size(200, 160)}

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts with a fresh form and sheet,
    ''' and Dispose closes them afterwards.
    ''' </summary>
    Public Sub New()
        ' 4 units a side: (200 - 20) / 4 = 45 px a unit across, 160 / 4 = 40 px a unit down.
        sheet.Xscale_Max = 4
        sheet.Yscale_Max = 4
        sheet.MarginX = 20
        host.Controls.Add(sheet)
        host.Show()
        ' Showing the form and then pumping messages lets the sheet create and paint its child
        ' controls before any test reads them.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Close()
        host.Dispose()
    End Sub

    Private Function Picture() As PictureBox
        Return CType(sheet.Controls("pictureMain"), PictureBox)
    End Function

    ''' <summary>
    ''' Refresh repaints at once and DoEvents handles whatever is still queued; the Image returned
    ''' is the shown bitmap itself, so later drawing changes it unless it was copied with Pixels.
    ''' </summary>
    Private Function Shown() As Bitmap
        sheet.Refresh()
        Application.DoEvents()
        Return CType(Picture().Image, Bitmap)
    End Function

    ''' <summary>
    ''' Comparing ToArgb values avoids Color equality, which also compares names and so would treat
    ''' a named color and a pixel read by GetPixel as different.
    ''' </summary>
    Private Shared Function IsColor(ByVal bmp As Bitmap, ByVal x As Integer, ByVal y As Integer, ByVal c As Color) As Boolean
        Return bmp.GetPixel(x, y).ToArgb() = c.ToArgb()
    End Function

    <Fact>
    Public Sub Notice_FillsControlBeforeAnyDrawing()
        sheet.Refresh()
        Dim label = sheet.Controls("lblDesc")
        Assert.True(label.Visible)
        Assert.Equal("GraphSheet Control - " & vbCrLf & vbCrLf & "Not Initialized (or) No graph to display", label.Text)
        Assert.Equal(sheet.ClientRectangle.Size, label.Size)
        Assert.False(Picture().Visible)
    End Sub

    <Fact>
    Public Sub Grid_DrawsLinesLabelsAndBorderAtTheScale()
        Assert.True(sheet.initializeGraphSheet())
        Dim bmp = Shown()
        Assert.True(Picture().Visible)
        Assert.Equal(sheet.Size, bmp.Size)
        Assert.Equal(BorderStyle.FixedSingle, Picture().BorderStyle)
        ' Vertical lines at x = 1, 2 and 3 fall at 20 + 45 × 1 = 65, 20 + 90 = 110 and 20 + 135 =
        ' 155.
        For Each x In {65, 110, 155}
            Assert.True(IsColor(bmp, x, 10, Color.LightPink))
        Next
        ' The horizontal line for y = 3 sits at 160 − 3 × 40 = 40.
        Assert.True(IsColor(bmp, 100, 40, Color.LightPink))
        ' Horizontal lines start at MarginX.
        Assert.Equal(0, bmp.GetPixel(10, 40).A)
        ' The label "1" under the first vertical line.
        Dim labelled = False
        ' The band looked at lies just right of the x = 65 line, along the bottom 20 rows where
        ' the labels are drawn.
        For x = 66 To 75
            For y = 140 To 159
                If IsColor(bmp, x, y, Color.Black) Then labelled = True
            Next
        Next
        Assert.True(labelled)

        ' From 1 to 5 the first line is labelled "2", as the second one is from 0 to 4.
        Dim two = Pixels(bmp.Clone(New Rectangle(110, 140, 20, 20), bmp.PixelFormat))
        ' The span is still 4, so the lines keep the same pixel columns and only their labels move
        ' along by one.
        sheet.Xscale_Min = 1 : sheet.Xscale_Max = 5
        Assert.True(sheet.initializeGraphSheet())
        bmp = Shown()
        Assert.Equal(two, Pixels(bmp.Clone(New Rectangle(65, 140, 20, 20), bmp.PixelFormat)))
    End Sub

    <Fact>
    Public Sub Grid_ZeroSpanFailsAndTheNextDrawingCallRetries()
        sheet.Xscale_Max = 0
        Assert.False(sheet.initializeGraphSheet())
        sheet.Xscale_Max = 4
        ' The scale is valid again, and DrawPoint returns True with the grid present without
        ' initializeGraphSheet being called again.
        Assert.True(sheet.DrawPoint(1, 1, Color.Red))
        Assert.True(IsColor(Shown(), 110, 10, Color.LightPink))
    End Sub

    <Fact>
    Public Sub LineGraph_JoinsMappedPointsAndMarksThem()
        sheet.AddPoint(1, 1.5D)
        sheet.AddPoint(3, 1.5D)
        Assert.True(sheet.DrawGraph(GraphSheet.PlotType.LineGraph, Color.Blue))
        Dim bmp = Shown()
        ' (1, 1.5) maps to (65, 100) and (3, 1.5) to (155, 100).
        Assert.True(IsColor(bmp, 100, 100, Color.Blue))
        ' (64, 98) lies off the flat line at y 100 but next to the point (65, 100), so it is
        ' colored only by the mark drawn at the point.
        Assert.True(IsColor(bmp, 64, 98, Color.Blue))
        Assert.True(IsColor(bmp, 154, 98, Color.Blue))

        ' From 1 to 5, (2, 3.5) maps to (65, 20) and (4, 3.5) to (155, 20).
        sheet.clearPointsTable()
        sheet.Xscale_Min = 1 : sheet.Xscale_Max = 5
        ' After the scale changes the grid is set up again before new points are added.
        sheet.initializeGraphSheet()
        sheet.AddPoint(2, 3.5D)
        sheet.AddPoint(4, 3.5D)
        Assert.True(sheet.DrawGraph(GraphSheet.PlotType.LineGraph, Color.Blue))
        Assert.True(IsColor(Shown(), 100, 20, Color.Blue))
    End Sub

    <Fact>
    Public Sub Curve_BendsSmoothlyThroughPointsWithoutMarks()
        ' These three points map to (65, 120), (110, 40) and (155, 120).
        sheet.AddPoint(1, 1)
        sheet.AddPoint(2, 3)
        sheet.AddPoint(3, 1)
        Assert.True(sheet.DrawGraph(GraphSheet.PlotType.Curve, Color.Green, False))
        Dim bmp = Shown()
        Assert.True(IsColor(bmp, 110, 40, Color.Green))
        ' With False as the third argument the pixel two rows above the peak stays uncolored, so
        ' no mark is drawn there.
        Assert.False(IsColor(bmp, 110, 38, Color.Green))
        ' Halfway from (65, 120) to (110, 40) a straight line is at y 80; the curve runs above it.
        Dim top = Enumerable.Range(0, 160).First(Function(y) IsColor(bmp, 87, y, Color.Green))
        Assert.True(top < 76, "curve at y " & top)
    End Sub

    <Fact>
    Public Sub NoPoints_DrawGraphFailsAndLeavesTheBitmap()
        sheet.initializeGraphSheet()
        Dim before = Pixels(Shown())
        ' With no points DrawGraph returns False and the bitmap keeps every pixel.
        Assert.False(sheet.DrawGraph(GraphSheet.PlotType.LineGraph, Color.Blue))
        Assert.Equal(before, Pixels(Shown()))

        sheet.AddPoint(1, 1.5D)
        sheet.AddPoint(3, 1.5D)
        sheet.DrawGraph(GraphSheet.PlotType.LineGraph, Color.Blue)
        sheet.clearPointsTable()
        before = Pixels(Shown())
        ' Points that were drawn and then cleared count as no points.
        Assert.False(sheet.DrawGraph(GraphSheet.PlotType.Curve, Color.Blue))
        Assert.Equal(before, Pixels(Shown()))
    End Sub

    <Fact>
    Public Sub NewSeries_StartsAfreshAndKeepsWhatWasDrawn()
        sheet.AddPoint(1, 1.5D)
        sheet.AddPoint(3, 1.5D)
        sheet.DrawGraph(GraphSheet.PlotType.LineGraph, Color.Blue)
        sheet.clearPointsTable()
        sheet.AddPoint(1, 3.5D)
        sheet.AddPoint(3, 3.5D)
        Assert.True(sheet.DrawGraph(GraphSheet.PlotType.LineGraph, Color.Red))
        Dim bmp = Shown()
        ' The blue series stays on the bitmap after clearPointsTable and a second DrawGraph.
        Assert.True(IsColor(bmp, 100, 100, Color.Blue))
        Assert.True(IsColor(bmp, 100, 20, Color.Red))
        ' Nothing joins (155, 100), the old series' end, to (65, 20), the new one's start.
        Assert.True(IsColor(bmp, 110, 60, Color.LightPink))
    End Sub

    <Fact>
    Public Sub SinglePoint_FillsADotOfTheSizeAtTheMappedPlace()
        Assert.True(sheet.DrawPoint(3, 3, Color.Red, 10))
        Dim bmp = Shown()
        ' (3, 3) maps to (155, 40); the dot spans 150 to 159.
        For Each x In {151, 155, 158}
            Assert.True(IsColor(bmp, x, 40, Color.Red))
        Next
        ' Pixels 148 and 161 fall just outside the 150 to 159 span of the 10 px dot.
        Assert.False(IsColor(bmp, 148, 40, Color.Red))
        Assert.False(IsColor(bmp, 161, 40, Color.Red))

        ' From 1 to 5, (4, 1) maps to (155, 120).
        sheet.Xscale_Min = 1 : sheet.Xscale_Max = 5
        sheet.initializeGraphSheet()
        Assert.True(sheet.DrawPoint(4, 1, Color.Red, 10))
        Assert.True(IsColor(Shown(), 155, 120, Color.Red))
    End Sub

    ''' <summary>
    ''' Each pixel is read row by row (index i gives column i Mod Width and row i \ Width) into an
    ''' ARGB array, so later drawing on the bitmap does not change the snapshot.
    ''' </summary>
    Private Shared Function Pixels(ByVal bmp As Bitmap) As Integer()
        Return Enumerable.Range(0, bmp.Width * bmp.Height).Select(Function(i) bmp.GetPixel(i Mod bmp.Width, i \ bmp.Width).ToArgb()).ToArray()
    End Function
End Class
