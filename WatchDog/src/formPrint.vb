Imports System.Drawing.Printing

Public Class formPrint

    Private _table As DataTable
    Private _replyTimes() As Integer
    Private _loadTimes() As Integer
    Private _dates() As Date

    Public Sub New()
        InitializeComponent()
        Me.Text = MLString.ml_string(113, "Print")
        Me.buttonPrint.Text = MLString.ml_string(113, "Print")
        Me.buttonClose.Text = MLString.ml_string(110, "Close")
    End Sub

    ''' <summary>
    ''' The report: key/value rows of the statistics table, and the reply and load times (ms)
    ''' measured at the given dates (in any order); the three arrays are read in parallel.
    ''' </summary>
    Public Sub SetData(ByVal table As DataTable, ByVal replyTimes() As Integer, ByVal loadTimes() As Integer, ByVal dates() As Date)
        _table = table
        _replyTimes = If(replyTimes, New Integer() {})
        _loadTimes = If(loadTimes, New Integer() {})
        _dates = If(dates, New Date() {})
        ' The availability window reads its points newest first; the chart draws them in time order.
        Dim count As Integer = Math.Min(_replyTimes.Length, Math.Min(_loadTimes.Length, _dates.Length))
        Array.Sort(CType(_dates.Clone(), Date()), _replyTimes, 0, count)
        Array.Sort(CType(_dates.Clone(), Date()), _loadTimes, 0, count)
        Array.Sort(_dates, 0, count)
        If previewBox.Image IsNot Nothing Then previewBox.Image.Dispose()
        previewBox.Image = RenderPage()
    End Sub

    ''' <summary>
    ''' The preview: the page the printer would get, drawn by the same DrawReport at 1/100 inch
    ''' per pixel. Mono's PrintPreviewControl needs an installed printer, so the page is drawn
    ''' here. Without printer settings the page is A4 with 1 inch margins.
    ''' </summary>
    Public Function RenderPage() As Bitmap
        Dim size As New Size(827, 1169)
        Dim m As New Margins(100, 100, 100, 100)
        Try
            With printDocument.DefaultPageSettings
                size = If(.Landscape, New Size(.PaperSize.Height, .PaperSize.Width), New Size(.PaperSize.Width, .PaperSize.Height))
                m = .Margins
            End With
        Catch ex As Exception
        End Try
        Dim page As New Bitmap(size.Width, size.Height)
        page.SetResolution(100, 100)
        Using g As Graphics = Graphics.FromImage(page)
            g.Clear(Color.White)
            DrawReport(g, New Rectangle(m.Left, m.Top, size.Width - m.Left - m.Right, size.Height - m.Top - m.Bottom))
        End Using
        Return page
    End Function

    Private Sub buttonPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonPrint.Click
        Try
            Using dlg As New PrintDialog()
                dlg.Document = printDocument
                If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    printDocument.Print()
                End If
            End Using
        Catch ex As Exception
            ' No printer installed, or the printer refused the job.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try
    End Sub

    Private Sub printDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles printDocument.PrintPage
        DrawReport(e.Graphics, e.MarginBounds)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws the title, the table and below it the chart of both series into the bounds.
    ''' </summary>
    Public Sub DrawReport(ByVal g As Graphics, ByVal bounds As Rectangle)
        Using font As New Font("Tahoma", 9), titleFont As New Font("Tahoma", 14, FontStyle.Bold)
            Dim y As Single = bounds.Top
            g.DrawString(MLString.ml_string(1, "Availability"), titleFont, Brushes.Black, bounds.Left, y)
            y += titleFont.GetHeight(g) * 1.5F

            ' Table: the key column is as wide as the widest key.
            If _table IsNot Nothing AndAlso _table.Columns.Count >= 2 Then
                Dim lineHeight As Single = font.GetHeight(g) + 4
                Dim keyWidth As Single = 0
                For Each row As DataRow In _table.Rows
                    keyWidth = Math.Max(keyWidth, g.MeasureString(Convert.ToString(row(0)), font).Width)
                Next
                keyWidth += 16
                For Each row As DataRow In _table.Rows
                    g.DrawString(Convert.ToString(row(0)), font, Brushes.Black, bounds.Left + 2, y + 2)
                    g.DrawString(Convert.ToString(row(1)), font, Brushes.Black, bounds.Left + keyWidth + 2, y + 2)
                    g.DrawRectangle(Pens.Gray, bounds.Left, y, keyWidth, lineHeight)
                    g.DrawRectangle(Pens.Gray, bounds.Left + keyWidth, y, bounds.Width - keyWidth, lineHeight)
                    y += lineHeight
                Next
            End If
            y += 20

            ' The chart takes the rest of the page, but is at most two thirds as high as wide.
            Dim chart As New RectangleF(bounds.Left + 50, y + font.GetHeight(g) * 2, bounds.Width - 60, Math.Min(bounds.Bottom - y - font.GetHeight(g) * 4, bounds.Width * 2 / 3))
            If chart.Height > 20 Then DrawChart(g, chart, font)
        End Using
    End Sub

    Private Sub DrawChart(ByVal g As Graphics, ByVal area As RectangleF, ByVal font As Font)
        Dim count As Integer = Math.Min(_replyTimes.Length, Math.Min(_loadTimes.Length, _dates.Length))
        Dim maxValue As Integer = 1
        For i As Integer = 0 To count - 1
            maxValue = Math.Max(maxValue, Math.Max(_replyTimes(i), _loadTimes(i)))
        Next

        ' Legend above the chart.
        Dim legendY As Single = area.Top - font.GetHeight(g) * 1.5F
        g.FillRectangle(Brushes.Blue, area.Left, legendY + 3, 12, 8)
        g.DrawString(MLString.ml_string(189, "Reply time"), font, Brushes.Black, area.Left + 16, legendY)
        g.FillRectangle(Brushes.Red, area.Left + 150, legendY + 3, 12, 8)
        g.DrawString(MLString.ml_string(190, "Load time"), font, Brushes.Black, area.Left + 166, legendY)

        ' Axes with the maximum (ms) and the first and last dates.
        g.DrawLine(Pens.Black, area.Left, area.Top, area.Left, area.Bottom)
        g.DrawLine(Pens.Black, area.Left, area.Bottom, area.Right, area.Bottom)
        Dim maxText As String = maxValue.ToString()
        g.DrawString(maxText, font, Brushes.Black, area.Left - g.MeasureString(maxText, font).Width - 2, area.Top)
        g.DrawString("0", font, Brushes.Black, area.Left - g.MeasureString("0", font).Width - 2, area.Bottom - font.GetHeight(g))
        If count = 0 Then Return
        g.DrawString(_dates(0).ToString(), font, Brushes.Black, area.Left, area.Bottom + 2)
        Dim lastText As String = _dates(count - 1).ToString()
        g.DrawString(lastText, font, Brushes.Black, area.Right - g.MeasureString(lastText, font).Width, area.Bottom + 2)

        ' Points are placed by time, so uneven gaps between checks show as such.
        Dim first As Double = _dates(0).ToOADate()
        Dim span As Double = Math.Max(_dates(count - 1).ToOADate() - first, 0.000001)
        Dim reply(count - 1), load(count - 1) As PointF
        For i As Integer = 0 To count - 1
            Dim x As Single = CSng(area.Left + If(count = 1, area.Width / 2, (_dates(i).ToOADate() - first) / span * area.Width))
            reply(i) = New PointF(x, area.Bottom - CSng(_replyTimes(i) / maxValue * area.Height))
            load(i) = New PointF(x, area.Bottom - CSng(_loadTimes(i) / maxValue * area.Height))
        Next
        Using replyPen As New Pen(Color.Blue, 1.5F), loadPen As New Pen(Color.Red, 1.5F)
            If count > 1 Then
                g.DrawLines(loadPen, load)
                g.DrawLines(replyPen, reply)
            Else
                g.DrawLine(loadPen, load(0).X - 2, load(0).Y, load(0).X + 2, load(0).Y)
                g.DrawLine(replyPen, reply(0).X - 2, reply(0).Y, reply(0).X + 2, reply(0).Y)
            End If
        End Using
    End Sub

End Class
