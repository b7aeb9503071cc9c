' Stand-in for the commercial ActiveReports engine: the viewer control. It draws one page of a Document at a
' time, fitted to the control, with System.Drawing; PageDown / PageUp (or a click) turn the pages.
Namespace ActiveReports.Viewer

    Public Class ReportViewer
        Inherits Control
        Private mDoc As Global.DataDynamics.ActiveReports.Document.Document
        Private mintPage As Integer

        Public Sub New()
            SetStyle(ControlStyles.Selectable Or ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            BackColor = Color.DimGray
        End Sub

        Public Property Document() As Global.DataDynamics.ActiveReports.Document.Document
            Get
                Return mDoc
            End Get
            Set(ByVal value As Global.DataDynamics.ActiveReports.Document.Document)
                mDoc = value
                mintPage = 0
                Invalidate()
            End Set
        End Property

        ''' <summary>The page shown (0 = first).</summary>
        Public Property PageIndex() As Integer
            Get
                Return mintPage
            End Get
            Set(ByVal value As Integer)
                If mDoc Is Nothing Then Exit Property
                mintPage = Math.Max(0, Math.Min(value, mDoc.Pages.Count - 1))
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.PageDown Then PageIndex += 1
            If e.KeyCode = Keys.PageUp Then PageIndex -= 1
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Focus()
            ' A left click turns to the next page and a right click to the one before; the
            ' ActiveReports viewer turns pages from its toolbar, not on a click.
            PageIndex += If(e.Button = MouseButtons.Right, -1, 1)
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If mDoc Is Nothing OrElse mDoc.Pages.Count = 0 Then Exit Sub
            Dim g As Graphics = e.Graphics
            g.DrawString((mintPage + 1) & " / " & mDoc.Pages.Count & "   PageDown / PageUp", Font, Brushes.White, 4, 2)
            ' ページを1インチ = sngZ ピクセルで (sngL, 20) から描く
            Dim sngZ As Single = Math.Min((ClientSize.Width - 8) / mDoc.PageWidth, (ClientSize.Height - 24) / mDoc.PageHeight)
            Dim sngL As Single = (ClientSize.Width - sngZ * mDoc.PageWidth) / 2
            g.FillRectangle(Brushes.White, sngL, 20, sngZ * mDoc.PageWidth, sngZ * mDoc.PageHeight)
            For Each it As Global.DataDynamics.ActiveReports.Document.PageItem In mDoc.Pages(mintPage).Items
                Dim rc As New RectangleF(sngL + it.X * sngZ, 20 + it.Y * sngZ, it.W * sngZ, it.H * sngZ)
                If Not it.Fill.IsEmpty Then
                    Using br As New SolidBrush(it.Fill)
                        g.FillRectangle(br, rc)
                    End Using
                ElseIf it.Line Then
                    ' Lines are drawn black, one pixel wide at any zoom, whatever weight and color
                    ' the report gave them.
                    g.DrawLine(Pens.Black, rc.X, rc.Y, rc.Right, rc.Bottom)
                ElseIf it.Text <> "" Then
                    Using f As New Font("IPAGothic", it.FontSize / 72 * sngZ, If(it.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel),
                          sf As New StringFormat(StringFormatFlags.NoWrap)
                        sf.LineAlignment = StringAlignment.Center
                        sf.Alignment = If(it.Align = "Right", StringAlignment.Far, If(it.Align = "Center", StringAlignment.Center, StringAlignment.Near))
                        g.DrawString(it.Text, f, Brushes.Black, rc, sf)
                    End Using
                End If
            Next
        End Sub
    End Class

End Namespace
