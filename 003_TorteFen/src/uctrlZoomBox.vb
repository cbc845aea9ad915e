' Shows one image in a panel that the user can pan, zoom and select on, painting it by hand
' through a translate-then-scale transform instead of using a picture box. A multi-page image is
' first stacked into one tall bitmap. All view state is an image origin and a scale: `_Pnt2` is
' what Paint draws with, `_Pnt1` is the committed origin, and every handler computes a new
' `_Pnt2`, invalidates, then copies it into `_Pnt1`. Middle drag pans, left drag selects a
' rectangle to zoom into, and the wheel zooms about the cursor. Resizing rescales around the panel
' centre, using `_Siz1` as the previous panel size.
Imports System
Imports System.Drawing
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Windows.Forms

Imports System.Drawing.Imaging


Friend Class uctrlImageView

    ''' <summary>
    ''' Displayed image; after assignment through Image it is the stacked copy made by GetBmp, or
    ''' the original value if stacking failed.
    ''' </summary>
    Private _Img As Image = Nothing
    ''' <summary>
    ''' Committed image origin in panel pixels. During a middle drag it temporarily holds the
    ''' cursor's offset from that origin instead.
    ''' </summary>
    Private _Pnt1 As PointF = New PointF(0, 0)
    ''' <summary>
    ''' Origin Paint translates to; handlers set it first and copy it back to `_Pnt1` after
    ''' invalidating.
    ''' </summary>
    Private _Pnt2 As PointF = New PointF(0, 0)
    ''' <summary>
    ''' Panel size at the last fit, reset or resize, used as the baseline when the next Resize
    ''' computes its scale ratio.
    ''' </summary>
    Private _Siz1 As SizeF = New SizeF(0, 0)
    Private _Siz2 As SizeF = New SizeF(0, 0)
    ''' <summary>
    ''' Selection rectangle in screen pixels, relative to the image origin; width and height may be
    ''' negative while dragging up or left, and all four zero means no selection.
    ''' </summary>
    Private _Rect As RectangleF = New RectangleF(0, 0, 0, 0)
    ''' <summary>
    ''' Screen pixels per image pixel, so 2 shows each image pixel as a 2x2 block.
    ''' </summary>
    Private _Scale As Single = 1
    ''' <summary>
    ''' Button of the last MouseDown, read by DoubleClick to choose between fit and actual size.
    ''' </summary>
    Private _MouseButton As MouseButtons = Windows.Forms.MouseButtons.None
    ''' <summary>
    ''' Set by a left double-click so the MouseUp that follows it skips the selection zoom and only
    ''' clears the flag.
    ''' </summary>
    Private _DoubleClickLeft As Boolean = False
    '' Zoom Image Box 출력 Picture Box로 Paint 하지 않고 출력, 2013.05.02

    Public Property Image() As Image
        Get
            Return _Img
        End Get
        Set(ByVal value As Image)

            ' Assignment stacks the pages, then shows the result at 100% centred; the getter
            ' returns the stacked bitmap, not the value given.
            _Img = GetBmp(value)

            ImageZoomNormal()
        End Set
    End Property

    ''' <summary>
    ''' Builds a bitmap as wide as the widest page and as tall as all pages plus a 1-pixel gap
    ''' between each pair. For three pages 100, 120 and 80 pixels tall the result is 302 pixels
    ''' tall. A single-page image yields a same-size copy.
    ''' </summary>
    Private Function GetBmp(ByVal ImageBitmap As System.Drawing.Image) As System.Drawing.Image
        Dim result As System.Drawing.Image = ImageBitmap

        Try
            ' Any exception here or below, including a Nothing argument, makes the function hand
            ' back the input unchanged.
            Dim allFrames = ImageBitmap.GetFrameCount(System.Drawing.Imaging.FrameDimension.Page)

            Dim tifHeight As Integer = 0
            Dim tifWidth As Integer = 0
            ' 전체 이미지의 사이즈 
            For i As Integer = 0 To allFrames - 1
                ImageBitmap.SelectActiveFrame(System.Drawing.Imaging.FrameDimension.Page, i)

                tifHeight += ImageBitmap.Height
                tifWidth = Math.Max(tifWidth, ImageBitmap.Width)
            Next i

            ' The extra allFrames - 1 rows hold the one-pixel separators added in the loop below.
            Dim combinedBitmap As New System.Drawing.Bitmap(tifWidth, tifHeight + allFrames - 1)

            ' -- criação dos bitmaps
            ' 새로생성한 Bitmap 에 Drawing 
            Dim verticalPosition As Integer = 0
            For i As Integer = 0 To allFrames - 1
                ImageBitmap.SelectActiveFrame(System.Drawing.Imaging.FrameDimension.Page, i)
                EmbedBitmap(ImageBitmap, combinedBitmap, verticalPosition)
                verticalPosition += ImageBitmap.Height + 1 ' 1 pixel of space between each frame
            Next i

            Return combinedBitmap
        Catch ex As Exception
            Return result
        End Try

    End Function

    ''' <summary>
    ''' Copies the active frame of the source pixel for pixel into the destination at the given row,
    ''' with source and destination rectangles of equal size so nothing is scaled.
    ''' </summary>
    Private Sub EmbedBitmap(ByVal SourceBitmap As Bitmap, ByRef DestinationBitmap As Bitmap, ByVal VerticalPosition As Integer)
        ' Get source (full area) from Origin Bitmap
        Dim sourceSize As New Rectangle(New Point(0, 0), New Size(SourceBitmap.Width, SourceBitmap.Height))

        ' Define the destination area of the graphics
        Dim destinationSize As New Rectangle(New Point(0, VerticalPosition), New Size(SourceBitmap.Width, SourceBitmap.Height))

        ' Draw to Destination Bitmap
        Using g As Graphics = Graphics.FromImage(DestinationBitmap)
            g.DrawImage(SourceBitmap, destinationSize, sourceSize, GraphicsUnit.Pixel)
        End Using
    End Sub

    Public Sub ImageClear()
        Try
            ' The setter first applies a 100% view; the fit that follows replaces it, so the
            ' placeholder is shown whole.
            Image = Simley()
            ImageZoomAll()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Fits the whole image in the panel and centres it. For a 400x300 panel and an 800x400 image,
    ''' n_x is 0.5 and n_y is 0.75, so the scale is 0.5 and the origin is (0, 50).
    ''' </summary>
    Public Sub ImageZoomAll()
        Try
            If _Img Is Nothing Then Exit Sub

            ' Any pending selection is dropped so Paint draws no rectangle.
            _Rect.X = 0
            _Rect.Y = 0
            _Rect.Width = 0
            _Rect.Height = 0

            Dim n_x As Single, n_y As Single
            n_x = Panel1.Width / _Img.Width
            n_y = Panel1.Height / _Img.Height

            If n_x < n_y Then _Scale = n_x Else _Scale = n_y

            _Siz2.Width = Panel1.Width
            _Siz2.Height = Panel1.Height

            _Pnt2.X = (_Siz2.Width - _Img.Width * _Scale) / 2
            _Pnt2.Y = (_Siz2.Height - _Img.Height * _Scale) / 2

            Panel1.Invalidate()

            _Pnt1.X = _Pnt2.X
            _Pnt1.Y = _Pnt2.Y

            ' Records the panel size as the baseline the next Resize scales from.
            _Siz1.Width = Panel1.Width
            _Siz1.Height = Panel1.Height

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the image at 100% centred; an image larger than the panel gets a negative origin, so
    ''' its edges are cropped equally.
    ''' </summary>
    Public Sub ImageZoomNormal()
        Try
            If _Img Is Nothing Then Exit Sub

            _Rect.X = 0
            _Rect.Y = 0
            _Rect.Width = 0
            _Rect.Height = 0

            _Scale = 1
            _Siz2.Width = Panel1.Width
            _Siz2.Height = Panel1.Height

            _Pnt2.X = (_Siz2.Width - _Img.Width * _Scale) / 2
            _Pnt2.Y = (_Siz2.Height - _Img.Height * _Scale) / 2

            Panel1.Invalidate()

            _Pnt1.X = _Pnt2.X
            _Pnt1.Y = _Pnt2.Y

            _Siz1.Width = Panel1.Width
            _Siz1.Height = Panel1.Height

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ImageRotate()
        Try
            If _Img Is Nothing Then Exit Sub
            ' Rotates the bitmap itself 90 degrees clockwise, so width and height swap and the
            ' view has to be recomputed by the caller.
            _Img.RotateFlip(RotateFlipType.Rotate90FlipNone)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ImageResize()
        Try
            If _Img Is Nothing Then Exit Sub
            If Me.Visible = False Then Exit Sub
            _Siz2.Width = Panel1.Width / _Siz1.Width
            _Siz2.Height = Panel1.Height / _Siz1.Height
            Dim tmp As Single = _Scale
            _Scale = _Scale * Sqrt(Pow(Panel1.Width, 2) * Pow(Panel1.Height, 2)) / Sqrt(Pow(_Siz1.Width, 2) * Pow(_Siz1.Height, 2))
            _Pnt2.X = _Pnt1.X - ((_Siz1.Width / 2 - _Pnt1.X) / tmp - (Panel1.Width / 2 - _Pnt1.X) / _Scale) * _Scale
            _Pnt2.Y = _Pnt1.Y - ((_Siz1.Height / 2 - _Pnt1.Y) / tmp - (Panel1.Height / 2 - _Pnt1.Y) / _Scale) * _Scale

            Panel1.Invalidate()

            _Pnt1.X = _Pnt2.X
            _Pnt1.Y = _Pnt2.Y

            _Siz1.Width = Panel1.Width
            _Siz1.Height = Panel1.Height
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Middle double-click fits the image and left double-click shows it at actual size; other
    ''' buttons do nothing.
    ''' </summary>
    Private Sub Panel1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.DoubleClick
        Try
            If _MouseButton = Windows.Forms.MouseButtons.Middle Then
                ImageZoomAll()
            ElseIf _MouseButton = Windows.Forms.MouseButtons.Left Then
                _DoubleClickLeft = True
                ImageZoomNormal()
            Else
            End If

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)

        End Try
    End Sub

    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown
        Try
            If _Img Is Nothing Then Exit Sub
            ' Focus lets this control receive the mouse wheel messages its MouseWheel handler
            ' relies on.
            Me.Focus()
            _MouseButton = e.Button
            If e.Button = Windows.Forms.MouseButtons.Middle Then
                ' The cursor shape doubles as the drag-mode state that MouseMove and MouseUp test.
                Panel1.Cursor = Cursors.NoMove2D
                ' Stores the cursor's offset from the image origin, so MouseMove can place the
                ' origin at cursor minus offset and keep the grabbed point under the pointer.
                _Pnt1.X = e.X - _Pnt1.X
                _Pnt1.Y = e.Y - _Pnt1.Y
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
                Panel1.Cursor = Cursors.SizeAll
                ' The selection starts at the press point measured from the image origin; the
                ' width and height set here are replaced on the first move.
                _Rect.X = e.X - _Pnt1.X
                _Rect.Y = e.Y - _Pnt1.Y
                _Rect.Width = e.X
                _Rect.Height = e.Y
            End If

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)

        End Try
    End Sub

    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseMove
        Try
            If _Img Is Nothing Then Exit Sub
            If Panel1.Cursor = Cursors.NoMove2D Then
                ' New origin keeps the grabbed point under the cursor; `_Pnt1` still holds the
                ' offset until MouseUp commits `_Pnt2`.
                _Pnt2.X = e.X - _Pnt1.X
                _Pnt2.Y = e.Y - _Pnt1.Y
                Panel1.Invalidate()
            ElseIf Panel1.Cursor = Cursors.SizeAll Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    ' Extent from the start point, negative when dragging up or left; Paint
                    ' normalises it for drawing.
                    _Rect.Width = e.X - _Pnt1.X - _Rect.X
                    _Rect.Height = e.Y - _Pnt1.Y - _Rect.Y
                    ' A zero extent leaves nothing to draw, so the repaint is skipped.
                    If _Rect.Width = 0 Or _Rect.Height = 0 Then Exit Sub
                    Panel1.Invalidate()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseUp
        Try
            If _Img Is Nothing Then Exit Sub
            If Panel1.Cursor = Cursors.NoMove2D Then
                ' Commits the pan, turning `_Pnt1` back from an offset into the origin.
                _Pnt1.X = _Pnt2.X
                _Pnt1.Y = _Pnt2.Y
            ElseIf Panel1.Cursor = Cursors.SizeAll Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    If _DoubleClickLeft Then
                        _DoubleClickLeft = False
                        Exit Sub
                    End If
                    _Rect.Width = e.X - _Pnt1.X - _Rect.X
                    _Rect.Height = e.Y - _Pnt1.Y - _Rect.Y
                    ' A click without a drag leaves zero width or height; the selection is then
                    ' cleared without any zoom.
                    If _Rect.Width = 0 Or _Rect.Height = 0 Then _Rect = RectangleF.Empty
                    ' Normalises the drag to a positive rectangle, then picks the scale that makes
                    ' it fill the panel on its tighter axis and moves its top-left corner to the
                    ' panel corner. Panel 400x300 at scale 1 with a 100x50 selection at X 200
                    ' gives n_x 4 and n_y 6, so the scale is 4 and the origin X is -200 / 1 * 4 =
                    ' -800.
                    If (_Rect.X = 0 And _Rect.Y = 0 And _Rect.Width = 0 And _Rect.Height = 0) = False Then
                        Dim tmpRect As RectangleF = New RectangleF(0, 0, 0, 0)
                        If _Rect.Width >= 0 Then
                            tmpRect.X = _Rect.X
                            tmpRect.Width = _Rect.Width
                        Else
                            tmpRect.X = _Rect.X + _Rect.Width
                            tmpRect.Width = -1 * _Rect.Width
                        End If
                        If _Rect.Height >= 0 Then
                            tmpRect.Y = _Rect.Y
                            tmpRect.Height = _Rect.Height
                        Else
                            tmpRect.Y = _Rect.Y + _Rect.Height
                            tmpRect.Height = -1 * _Rect.Height
                        End If
                        Dim tmp, n_x, n_y As Single
                        tmp = _Scale
                        n_x = Panel1.Width * _Scale / tmpRect.Width
                        n_y = Panel1.Height * _Scale / tmpRect.Height
                        If n_x < n_y Then _Scale = n_x Else _Scale = n_y
                        _Pnt2.X = -tmpRect.X / tmp * _Scale
                        _Pnt2.Y = -tmpRect.Y / tmp * _Scale
                    End If

                    ' The selection is cleared whether or not a zoom happened.
                    _Rect.X = 0
                    _Rect.Y = 0
                    _Rect.Width = 0
                    _Rect.Height = 0
                    Panel1.Invalidate()

                    _Pnt1.X = _Pnt2.X
                    _Pnt1.Y = _Pnt2.Y
                End If
            Else
                If e.Button = Windows.Forms.MouseButtons.Right Then
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)

        Finally
            ' Resetting the cursor ends the drag mode, so moves with no button pressed do nothing.
            Panel1.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub uctrlImageView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' A small placeholder makes the null checks pass before ImageClear loads the real
            ' image.
            _Img = New Bitmap(16, 16)

            Me.SuspendLayout()
            ' Seeds the Resize baseline with the panel's starting size.
            _Siz1.Width = Panel1.Width
            _Siz1.Height = Panel1.Height
            Me.ResumeLayout()

            Panel1.Invalidate()
            ImageClear()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub Panel1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            If _Img Is Nothing Then Exit Sub
            Dim tmp As Single = _Scale
            ' A positive delta zooms out by 5%; any other delta zooms in by 5%.
            If e.Delta > 0 Then
                _Scale -= _Scale / 100 * 5
            Else
                _Scale += _Scale / 100 * 5
            End If
            ' A scale of zero or below is replaced by 0.05.
            If _Scale <= 0 Then _Scale = 0.05
            ' Keeps the image point under the cursor fixed. With origin 0, cursor at 100, old
            ' scale 1 and new scale 1.05, the origin becomes about -5, so image point 100 is drawn
            ' at -5 + 105 = 100.
            _Pnt2.X = _Pnt1.X - ((e.X - _Pnt1.X) / tmp - (e.X - _Pnt1.X) / _Scale) * _Scale
            _Pnt2.Y = _Pnt1.Y - ((e.Y - _Pnt1.Y) / tmp - (e.Y - _Pnt1.Y) / _Scale) * _Scale
            Panel1.Invalidate()
            _Pnt1.X = _Pnt2.X
            _Pnt1.Y = _Pnt2.Y
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Try
            If _Img Is Nothing Then Exit Sub
            Dim g As Graphics = e.Graphics


            If _Img Is Nothing Then
                g.Clear(Color.Transparent)
                Exit Sub
            End If
            ' An infinite or NaN scale would make the transform unusable, so nothing is drawn.
            If Single.IsInfinity(_Scale) Or Single.IsNaN(_Scale) Then Exit Sub

            g.SmoothingMode = SmoothingMode.Default
            g.InterpolationMode = InterpolationMode.HighQualityBicubic

            ' Translation is applied before scaling, so image pixel x lands at `_Pnt2.X` + x *
            ' `_Scale`.
            g.TranslateTransform(_Pnt2.X, _Pnt2.Y)
            g.ScaleTransform(_Scale, _Scale)
            g.DrawImage(_Img, 0, 0)

            ' The selection is stored in screen pixels, so it is divided by the scale here to
            ' cancel the scale transform and appear where the mouse dragged it. A negative extent
            ' is flipped so the rectangle starts at its top-left corner.
            If (_Rect.X = 0 And _Rect.Y = 0 And _Rect.Width = 0 And _Rect.Height = 0) = False Then
                Dim myPen As Pen = New Pen(Color.Red)
                myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                Dim DrawRect As Rectangle = New Rectangle(0, 0, 0, 0)
                If _Rect.Width >= 0 Then
                    DrawRect.X = _Rect.X / _Scale
                    DrawRect.Width = _Rect.Width / _Scale
                Else
                    DrawRect.X = _Rect.X / _Scale + _Rect.Width / _Scale
                    DrawRect.Width = -1 * _Rect.Width / _Scale
                End If
                If _Rect.Height >= 0 Then
                    DrawRect.Y = _Rect.Y / _Scale
                    DrawRect.Height = _Rect.Height / _Scale
                Else
                    DrawRect.Y = _Rect.Y / _Scale + _Rect.Height / _Scale
                    DrawRect.Height = -1 * _Rect.Height / _Scale
                End If
                g.DrawRectangle(myPen, DrawRect)
                myPen.Dispose()
            End If
        Catch ex As Exception

        Finally
        End Try
    End Sub

    Private Sub Panel1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.Resize
        Try
            If _Img Is Nothing Then Exit Sub
            ' A panel of no size (the form minimized) keeps the last view, so restoring scales from it.
            If Panel1.Width = 0 Or Panel1.Height = 0 Then Exit Sub
            ' Scales by the square root of the area ratio. Going from 400x300 to 800x600
            ' multiplies the scale by sqrt(480000 / 120000) = 2.
            _Siz2.Width = Panel1.Width / _Siz1.Width
            _Siz2.Height = Panel1.Height / _Siz1.Height
            Dim tmp As Single = _Scale
            _Scale = _Scale * Sqrt(Panel1.Width * Panel1.Height) / Sqrt(_Siz1.Width * _Siz1.Height)
            ' Places the image point that sat at the old panel centre at the new panel centre.
            _Pnt2.X = _Pnt1.X - ((_Siz1.Width / 2 - _Pnt1.X) / tmp - (Panel1.Width / 2 - _Pnt1.X) / _Scale) * _Scale
            _Pnt2.Y = _Pnt1.Y - ((_Siz1.Height / 2 - _Pnt1.Y) / tmp - (Panel1.Height / 2 - _Pnt1.Y) / _Scale) * _Scale

            Panel1.Invalidate()
            _Pnt1.X = _Pnt2.X
            _Pnt1.Y = _Pnt2.Y

            _Siz1.Width = Panel1.Width
            _Siz1.Height = Panel1.Height
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Starts from the "ImageView" resource. If ImageView.jpg exists in the image directory it is
    ''' used instead; otherwise ImageView.bmp is used if it exists.
    ''' </summary>
    Private Function Simley() As Bitmap
        Dim btmBitmap As Bitmap = CType(clsGlobal.Rm.GetImage("ImageView"), Bitmap)

        Dim imgName As String = System.IO.Path.Combine(clsGlobal.GetImageDir, "ImageView.jpg")
        If (System.IO.File.Exists(imgName)) Then
            btmBitmap = New Bitmap(imgName)
        Else
            imgName = System.IO.Path.Combine(clsGlobal.GetImageDir, "ImageView.bmp")
            If (System.IO.File.Exists(imgName)) Then
                btmBitmap = New Bitmap(imgName)
            End If
        End If

        Return btmBitmap
    End Function

    Private Sub ToolZoomAll_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ToolZoomAll.Click
        Try
            ImageZoomAll()
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ToolZoomNormal_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ToolZoomNormal.Click
        Try
            ImageZoomNormal()
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ToolRotate_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ToolRotate.Click
        Try

            ImageRotate()
            ' Refitting is needed after rotation because width and height have swapped.
            ImageZoomAll()
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical)
        End Try
    End Sub


End Class

''' <summary>
''' Panel that paints only on WM_PAINT into an off-screen buffer, which keeps repeated invalidation
''' during pan and zoom from flickering.
''' </summary>
Friend Class uctrlPanel
    Inherits Panel

    Public Sub New()
        MyBase.New()
        MyBase.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub
End Class
