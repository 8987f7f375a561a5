''' <summary>
''' A WinForms control that plots values onto an off-screen bitmap and shows that bitmap in a
''' picture box. initializeGraphSheet builds the bitmap, works out the pixels per unit from the
''' scale fields and draws the grid and labels. AddPoint keeps a series of converted pixel points,
''' DrawGraph joins them as lines or a curve, and DrawPoint draws single dots. Each drawing call
''' first initializes the sheet if that has not happened yet. The Paint handler shows the bitmap, or
''' a placeholder label if the bitmap is Nothing.
''' </summary>
Public Class GraphSheet

    Public Enum PlotType
        LineGraph = 0
        Curve = 1
    End Enum

    Public Xscale_units As Double = 1
    Public Yscale_units As Double = 1
    Public Xscale_Max As Long = 3
    Public Yscale_Max As Long = 3
    Public Xscale_Min As Long = 0
    Public Yscale_Min As Long = 0
    Public displayXUnits As Boolean = True
    Public displayYUnits As Boolean = True
    ''' <summary>
    ''' Holds pixel coordinates that are already converted, not data values, so changing the scale
    ''' later does not move stored points.
    ''' </summary>
    Private Points() As System.Drawing.PointF
    ''' <summary>
    ''' Set only after initialization succeeds, so a failed attempt is retried on the next drawing
    ''' call.
    ''' </summary>
    Private bInitializedSheet As Boolean = False
    Public showGridLines As Boolean = True
    Public showBorder As Boolean = True
    Private oG As System.Drawing.Graphics
    Private oGraph As Bitmap
    Private oPen As Pen
    Private oFont As Font
    Private oSolidBrush As SolidBrush
    Public fontSize As Single = 8
    Public MarginX As Integer = 0
    Public MarginY As Integer = 0

    Private XPoints As Short
    Private YPoints As Short
    Private Xaxis_scale As Decimal
    Private Yaxis_scale As Decimal


    Sub AddPoint(ByVal x As Decimal, ByVal y As Decimal)
        If Not bInitializedSheet Then
            initializeGraphSheet()
        End If

        If IsNothing(Points) Then
            ReDim Points(0)
        Else
            ReDim Preserve Points(UBound(Points) + 1)
        End If

        ' Example with the default range 0 to 3, unit 1, width 300 and MarginX 0: the scale is 100
        ' px per unit, so x = 1.5 maps to 150.
        Points(UBound(Points)).X = ((x - Xscale_Min) / Xscale_units * Xaxis_scale) + MarginX
        ' Y is flipped so larger values sit higher. With max 3, unit 1 and 100 px per unit, y = 1
        ' maps to (3-1)/1*100 = 200. No MarginY is added here.
        Points(UBound(Points)).Y = (Yscale_Max - y) / Yscale_units * Yaxis_scale

    End Sub

    Sub clearPointsTable()
        ' Only empties the series. What is already drawn on the bitmap stays until the sheet is
        ' initialized again.
        Points = Nothing
    End Sub

    Function DrawPoint(ByVal x As Decimal, ByVal y As Decimal, ByVal color As System.Drawing.Color, Optional ByVal pointSize As Single = 6) As Boolean
        Try
            If Not bInitializedSheet Then
                initializeGraphSheet()
            End If
            Dim xx As Single, yy As Single
            xx = ((x - Xscale_Min) / Xscale_units * Xaxis_scale) + MarginX
            yy = (Yscale_Max - y) / Yscale_units * Yaxis_scale
            ' Shifts by half the size so the ellipse is centred on the point instead of starting
            ' at its top-left corner.
            xx = xx - pointSize / 2
            yy = yy - pointSize / 2
            oSolidBrush.Color = color
            oG.FillEllipse(oSolidBrush, xx, yy, pointSize, pointSize)
            Me.Invalidate()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Function DrawGraph(ByVal PlotType As PlotType, ByVal color As System.Drawing.Color, Optional ByVal bMarkPoints As Boolean = True) As Boolean
        Try
            If Not bInitializedSheet Then
                initializeGraphSheet()
            End If
            oPen.Color = color : oSolidBrush.Color = color
            ' Both calls use every point added since the last clear. If no points are stored, the
            ' call throws and the function returns False.
            If PlotType = PlotType.Curve Then
                oG.DrawCurve(oPen, Points)
            Else
                oG.DrawLines(oPen, Points)
            End If

            ' Marks each vertex with a 4 px dot centred on the point.
            If bMarkPoints Then
                For Each pt As PointF In Points
                    oG.FillEllipse(oSolidBrush, pt.X - 2, pt.Y - 2, 4, 4)
                Next
            End If

            Me.Invalidate()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Function initializeGraphSheet() As Boolean
        Dim i As Integer
        Dim xx As Single, yy As Single
        Try
            ' A new bitmap is created on each call, so calling again wipes everything drawn so far
            ' and applies the current scale fields and size.
            oGraph = New Bitmap(Me.Width, Me.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            If Not IsNothing(oG) Then oG.Dispose()
            oG = System.Drawing.Graphics.FromImage(oGraph)
            oPen = New System.Drawing.Pen(System.Drawing.Color.Black)
            oFont = New System.Drawing.Font("Verdana", 7, System.Drawing.FontStyle.Regular)
            oSolidBrush = New SolidBrush(Color.Black)

            'PictureMain
            pictureMain.Left = 0
            pictureMain.Top = 0
            pictureMain.Width = Me.Width
            pictureMain.Height = Me.Height

            ' Counts the grid divisions. With Max 3, Min 0 and unit 1, this gives 3 vertical grid
            ' lines.
            XPoints = (Xscale_Max - Xscale_Min) / Xscale_units
            YPoints = (Yscale_Max - Yscale_Min) / Yscale_units

            ' Pixels per unit. MarginX shifts the plot right and MarginY takes space from the
            ' bottom. Both results are reused by every later point conversion.
            Xaxis_scale = (pictureMain.Width - MarginX) / XPoints
            Yaxis_scale = (pictureMain.Height - MarginY) / YPoints

            If showBorder = True Then
                pictureMain.BorderStyle = BorderStyle.FixedSingle
            End If

            If showGridLines Then
                ' Starts at 1, so no line is drawn at the minimum edge. Each label shows the value
                ' at its line.
                For i = 1 To XPoints
                    oG.DrawLine(Pens.LightPink, (i * Xaxis_scale) + MarginX, pictureMain.Height - MarginY, (i * Xaxis_scale) + MarginX, 0)
                    xx = (i * Xaxis_scale) + MarginX
                    yy = pictureMain.Height - MarginY - 20
                    If displayXUnits Then
                        oG.DrawString(Xscale_Min + (i * Xscale_units), New Font("Verdana", fontSize, FontStyle.Regular), Brushes.Black, xx, yy)
                    End If
                Next

                For i = 1 To YPoints
                    oG.DrawLine(Pens.LightPink, 0 + MarginX, i * Yaxis_scale, pictureMain.Width, i * Yaxis_scale)
                    xx = 0 + MarginX + 2
                    yy = i * Yaxis_scale
                    If displayYUnits Then
                        ' Y labels count down from the maximum because row i is i units below the
                        ' top.
                        oG.DrawString(Yscale_Max - (i * Yscale_units), New Font("Verdana", fontSize, FontStyle.Bold), Brushes.Black, xx, yy)
                    End If
                Next
            End If

            oG.Flush()
            Me.Invalidate()
        Catch ex As Exception
            Return False
        End Try
        ' Reached only when no exception was raised above.
        bInitializedSheet = True
        Return True
    End Function

    Private Sub GraphSheet_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' oGraph is Nothing until initialization succeeds, so until then the placeholder label
        ' fills the control.
        If Not IsNothing(oGraph) Then
            lblDesc.Visible = False
            Me.pictureMain.Image = Me.oGraph
            pictureMain.Visible = True
        Else
            lblDesc.Left = 0
            lblDesc.Top = 0
            lblDesc.Width = Me.Width
            lblDesc.Height = Me.Height
            lblDesc.Text = "GraphSheet Control - " & vbCrLf & vbCrLf & _
                            "Not Initialized (or) No graph to display"
            lblDesc.TextAlign = ContentAlignment.MiddleCenter
            lblDesc.Visible = True
        End If
    End Sub
End Class
