''' <summary>
''' Gives a PictureBox fast visual feedback during zooming and dragging by transforming a bitmap of
''' what is already shown. The mouse-wheel handler scales the current image about the cursor and
''' updates the Screen_info view rectangle to match. For dragging and overlays, getPictureImage
''' first copies the image into backCanvas, and DragPicture, setBackCanvasSamePosition and
''' GetBackCanvasGrapics then draw from that copy. GetBackCanvasGrapics must be followed by
''' setGraphics, which shows canvasSub and disposes the Graphics.
''' </summary>
Public Class clsPictureBoxDragOrWheelImageChange
    Private picMap As PictureBox
    Private backCanvas As Bitmap    '背景イメージ用キャンバス
    Private canvasSub As Bitmap     '背景描画用のサブキャンバス

    Public Sub New(ByRef pictureBox As PictureBox)
        picMap = pictureBox
    End Sub
    Public Sub pictureBoxMouseWheel(ByVal CenterLocation As Drawing.Point,
                                    ByVal wheelDelta As Integer,
                                    ByRef ScrData As Screen_info)
        Dim PlusValue As Single = 0.5

        Dim param As Single
        ' Scrolling the wheel down halves the image (param 0.5), and scrolling up doubles it
        ' (param 2).
        If wheelDelta < 0 Then
            param = 1.0F - (PlusValue)
        Else
            param = 1.0F + (PlusValue * 2)
        End If
        With picMap
            Dim canvas As New Bitmap(.Width, .Height)
            Dim g As Graphics = Graphics.FromImage(canvas)

            ' Drawing at center minus center×param keeps the pixel under the cursor in place. With
            ' the cursor at (100,50) and param 2, the image is drawn at (-100,-50) at twice the
            ' size, so old x 100 lands at -100 + 2×100 = 100.
            Dim drawPoint As New PointF(CenterLocation.X - (CenterLocation.X * param),
                                        CenterLocation.Y - (CenterLocation.Y * param))
            Dim drawSize As New SizeF(.Width * param, .Height * param)

            Dim rect As New Rectangle(New Point(CInt(drawPoint.X), CInt(drawPoint.Y)), New Size(CInt(drawSize.Width), CInt(drawSize.Height)))

            If Not (.Image Is Nothing) Then
                g.DrawImage(.Image, rect)
                .Image.Dispose()
            End If
            .Image = canvas
            .Refresh()

            g.Dispose()
        End With

        Dim pointSR As PointF = ScrData.getSRXY(CenterLocation)
        Dim WT As Single = pointSR.Y - ScrData.ScrView.Top
        Dim WB As Single = ScrData.ScrView.Bottom - pointSR.Y
        Dim WL As Single = pointSR.X - ScrData.ScrView.Left
        Dim WR As Single = ScrData.ScrView.Right - pointSR.X

        ' Each distance from the cursor's map point to a view edge is divided by param, so the
        ' view matches the scaled bitmap. With param 2, a left distance of 40 becomes 20.
        ScrData.ScrView = RectangleF.FromLTRB(pointSR.X - (WL / param),
                                               pointSR.Y - (WT / param),
                                               pointSR.X + (WR / param),
                                               pointSR.Y + (WB / param))
    End Sub
    ''' <summary>
    ''' 背景用画像の取得
    ''' </summary>
    Public Sub getPictureImage()
        'バックキャンバスの作製
        backCanvas = New Bitmap(picMap.Width, picMap.Height)
        Dim g As Graphics = Graphics.FromImage(backCanvas)

        'バックキャンバスに現在の画面を書き込み
        If Not picMap.Image Is Nothing Then g.DrawImage(picMap.Image, 0, 0)

        g.Dispose()
    End Sub

    ''' <summary>
    ''' 背景用画像を利用し画面を描画する
    ''' </summary>
    Public Sub setBackCanvasSamePosition()
        'メインのキャンバスを新規作製
        Dim canvasMain As New Bitmap(picMap.Width, picMap.Height)
        Dim g As Graphics = Graphics.FromImage(canvasMain)
        Dim p As New Point(0, 0)
        'メインキャンバスにバックイメージのキャンバスに書き込み
        g.DrawImage(backCanvas, p)
        'PictureBoxの表示を更新します
        picMap.Image = canvasMain
        picMap.Refresh()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' ドラッグ中の座標により線形を変化させる
    ''' </summary>
    ''' <param name="MousePosition"></param>
    ''' <param name="mouseDownPosition"></param>
    Public Sub DragPicture(ByVal MousePosition As Point, ByVal mouseDownPosition As Point)
        'メインのキャンバスを新規作製
        Dim canvasMain As New Bitmap(picMap.Width, picMap.Height)
        Dim g As Graphics = Graphics.FromImage(canvasMain)
        ' The offset is the drag distance: pressed at (10,10) and now at (30,5), the copy is drawn
        ' at (20,-5).
        Dim p As New Point(MousePosition.X - mouseDownPosition.X, MousePosition.Y - mouseDownPosition.Y)
        'メインキャンバスにバックイメージのキャンバスに書き込み
        g.DrawImage(backCanvas, p)
        'PictureBoxの表示を更新します
        If picMap.Image IsNot Nothing Then picMap.Image.Dispose()
        picMap.Image = canvasMain
        picMap.Refresh()
        g.Dispose()
    End Sub

    Public Function GetBackCanvasGrapics() As Graphics
        canvasSub = New Drawing.Bitmap(picMap.Width, picMap.Height)
        Dim g2 As Graphics = Graphics.FromImage(canvasSub)
        g2.DrawImage(backCanvas, 0, 0)
        Return g2
    End Function
    Public Sub setGraphics(ByRef g As Graphics)
        If picMap.Image IsNot Nothing Then picMap.Image.Dispose()
        picMap.Image = canvasSub
        picMap.Refresh()
        g.Dispose()
    End Sub


    Public Sub DisposeBackCanvasPictureImage()
        ' After this call, getPictureImage must run again before any method that draws backCanvas.
        backCanvas.Dispose()
    End Sub

End Class
