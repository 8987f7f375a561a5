''' <summary>
''' A host's part: a Form holding a GraphSheet, a line graph, then a new series as a curve, and one point.
''' </summary>
Module Example
    Sub Main()
        Dim form As New Form With {.Text = "GraphSheet example", .ClientSize = New Size(420, 320)}
        Dim sheet As New GraphSheet With {.Location = New Point(10, 10), .Size = New Size(400, 300)}
        form.Controls.Add(sheet)

        sheet.Xscale_Max = 10
        sheet.Yscale_Max = 100
        sheet.Yscale_units = 10
        sheet.MarginX = 30
        sheet.MarginY = 10

        For Each p In {New PointF(1, 20), New PointF(2, 45), New PointF(3, 30), New PointF(4, 70)}
            sheet.AddPoint(p.X, p.Y)
        Next
        sheet.DrawGraph(GraphSheet.PlotType.LineGraph, Color.Blue)

        sheet.clearPointsTable()
        For Each p In {New PointF(5, 10), New PointF(6, 40), New PointF(7, 25), New PointF(8, 80)}
            sheet.AddPoint(p.X, p.Y)
        Next
        sheet.DrawGraph(GraphSheet.PlotType.Curve, Color.Green)

        sheet.DrawPoint(9, 90, Color.Red, 10)
        Application.Run(form)
    End Sub
End Module
