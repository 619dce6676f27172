Imports System.IO
Public Class Form1
    ''' <summary>
    ''' Read once from the assembly's title attribute and used as the caption of the message boxes
    ''' this form shows.
    ''' </summary>
    Public AppTitle As String = CType(System.Attribute.GetCustomAttribute(System.Reflection.Assembly.GetExecutingAssembly(), GetType(System.Reflection.AssemblyTitleAttribute)), System.Reflection.AssemblyTitleAttribute).Title

    ''' <summary>
    ''' Mouse state for picMap: a left press sets down, the first move away from the press point
    ''' sets downAndMove, and every release goes back to up.
    ''' </summary>
    Private mousePointingSituation As mousePointingSituations
    ''' <summary>
    ''' Client position of the last left press; it anchors both the live drag and the view shift
    ''' applied on release.
    ''' </summary>
    Private mouseDownPosition As Point
    Private picMapImageOperation As clsPictureBoxDragOrWheelImageChange
    Private MapData As clsMapData
    Private ScrData As Screen_info
    Private TileMap As New clsTileMapService
    Private TileMapView As strTileMapViewInfo
    ''' <summary>
    ''' Hit radius in pixels for getNearestPicPoint and the scale of the markers, where 100 units of
    ''' DirMarker equal this many pixels.
    ''' </summary>
    Private picMarkerSize As Integer = 20
    ''' <summary>
    ''' Length in pixels of the longer side of each stored thumbnail.
    ''' </summary>
    Private thumbS As Integer = 200
    ''' <summary>
    ''' Cap on how many thumbnails are built, and highlighted, for one cluster of nearby markers.
    ''' </summary>
    Private ThumbPrintMax As Integer = 50
    ''' <summary>
    ''' Only the first pictureFileNum entries are valid; getJpegFileData grows the array with spare
    ''' slots beyond them.
    ''' </summary>
    Private pictureFileList() As PictureFileListInfo
    Private pictureFileNum As Integer
    Private DirMarker() As Point
    Private picThumbnailBox() As PictureBox
    Private lblThumbnailTitle() As Label
    Private ToolTip1 As ToolTip
    ''' <summary>
    ''' Indices into pictureFileList of the visible markers under the cursor, in list order, or
    ''' Nothing when there are none.
    ''' </summary>
    Private NearP() As Integer
    ''' <summary>
    ''' Index of the first picture under the cursor, or -1 when the cursor is over no marker.
    ''' </summary>
    Private selectingFileNumber As Integer
    Private SelectedFolder As String = ""
    ''' <summary>
    ''' When True, hovering no longer rebuilds or clears the thumbnails, so a crowded cluster stays
    ''' open for clicking; a click on the cluster toggles it.
    ''' </summary>
    Private picLockF As Boolean
    ''' <summary>
    ''' Size and splitter position handed to and read back from the picture dialog.
    ''' </summary>
    Private frmPictureSize As Size
    Private frmPictureSplitterDistance As Integer

    Public Sub New()
        InitializeComponent()
        ' Form1_Load has no Handles clause, so this line is what makes it run on Load.
        AddHandler Me.Load, AddressOf Form1_Load
    End Sub

#Region "GPS情報抽出"
    ''' <summary>
    ''' Opens the file as a Bitmap and looks up each tag by finding its id in PropertyIdList and
    ''' reading PropertyItems at the same index. A file that cannot be opened returns GPSflag False
    ''' with thumbBmp untouched; thumbBmp is only assigned when GPS data is found.
    ''' </summary>
    Private Function getExifProperty(ByVal FileName As String, ByRef thumbBmp As Bitmap) As strExifProperty
        Dim bmp As Bitmap
        Dim m As Integer
        Dim propertyIds() As Integer
        Dim cPropItem As System.Drawing.Imaging.PropertyItem
        Dim retExif As New strExifProperty

        Try
            ' Non-image or unreadable files throw here, and the caller skips them because GPSflag
            ' is False.
            bmp = New Bitmap(FileName)
        Catch ex As Exception
            retExif.GPSflag = False
            Return retExif
        End Try
        propertyIds = bmp.PropertyIdList
        retExif.Size = bmp.Size
        m = Array.IndexOf(propertyIds, &H9003)  'EXIFタグ 日付
        If m = -1 Then
            retExif.time = Date.MinValue
        Else
            cPropItem = bmp.PropertyItems(m)
            ' ASCtoStr drops the NUL terminator, which TryParseExact would otherwise reject.
            Dim mt As String = ASCtoStr(cPropItem.Value)
            ' EXIF dates use colons in the date part. Any other layout, such as a blank-filled
            ' date, leaves Date.MinValue, the same as a missing date.
            Date.TryParseExact(mt, "yyyy:MM:dd HH:mm:ss", Nothing, Globalization.DateTimeStyles.None, retExif.time)
        End If

        m = Array.IndexOf(propertyIds, &H10F)  'EXIFタグ メーカー名
        If m = -1 Then
            retExif.MakerName = ""
        Else
            cPropItem = bmp.PropertyItems(m)
            retExif.MakerName = ASCtoStr(cPropItem.Value)
        End If

        m = Array.IndexOf(propertyIds, &H110)  'EXIFタグ カメラモデル名
        If m = -1 Then
            retExif.ModelName = ""
        Else
            cPropItem = bmp.PropertyItems(m)
            retExif.ModelName = ASCtoStr(cPropItem.Value)
        End If

        m = Array.IndexOf(propertyIds, &H112)  'EXIFタグ 方向
        If m = -1 Then
            retExif.Orientation = 1
        Else
            ' A missing orientation defaults to 1, which getJpegFileData maps to no rotation.
            retExif.Orientation = BitConverter.ToInt16(bmp.PropertyItems(m).Value, 0)
        End If

        '緯度方向(N:北緯 S:南緯)
        Dim LatDirection As String = ""
        ' GPS tag 1 holds the N/S reference letter; tag 2 holds degrees, minutes and seconds as
        ' three 8-byte rationals, hence offsets 0, 8 and 16.
        m = Array.IndexOf(propertyIds, 1)
        If m = -1 Then
            retExif.GPSflag = False
        Else
            retExif.GPSflag = True

            cPropItem = bmp.PropertyItems(m)
            LatDirection = ASCtoStr(cPropItem.Value)

            cPropItem = bmp.PropertyItems(Array.IndexOf(propertyIds, 2))
            Dim dD As Single = RationalToSingle(cPropItem.Value, 0)
            Dim dM As Single = RationalToSingle(cPropItem.Value, 8)
            Dim dS As Single = RationalToSingle(cPropItem.Value, 16)

            ' Example: 35°30'36" gives 35 + 30/60 + 36/3600 = 35.51.
            retExif.LatLon.Latitude = dD + dM / 60.0! + dS / 3600.0!
            If LatDirection = "S" Then retExif.LatLon.Latitude = -retExif.LatLon.Latitude
        End If

        '経度方向(E:東経 W:西経)
        Dim LonDirection As String = ""
        ' GPSflag is assigned again here, so the returned value depends on tag 3, the E/W
        ' reference, alone.
        m = Array.IndexOf(propertyIds, 3)
        If m = -1 Then
            retExif.GPSflag = False
        Else
            retExif.GPSflag = True

            cPropItem = bmp.PropertyItems(m)
            LonDirection = ASCtoStr(cPropItem.Value)

            cPropItem = bmp.PropertyItems(Array.IndexOf(propertyIds, 4))
            Dim dD As Single = RationalToSingle(cPropItem.Value, 0)
            Dim dM As Single = RationalToSingle(cPropItem.Value, 8)
            Dim dS As Single = RationalToSingle(cPropItem.Value, 16)

            ' Example: 139°45'0" gives 139.75, then negated for a western reference.
            retExif.LatLon.Longitude = dD + dM / 60.0! + dS / 3600.0!
            If LonDirection = "W" Then retExif.LatLon.Longitude = -retExif.LatLon.Longitude
        End If

        '高さ(海面からの高さ)
        m = Array.IndexOf(propertyIds, 6)
        If m = -1 Then
            ' -9999 is the sentinel for no altitude.
            retExif.Altitude = -9999
        Else
            cPropItem = bmp.PropertyItems(m)
            retExif.Altitude = RationalToSingle(cPropItem.Value, 0)
        End If

        '撮影方向
        Dim DirectionNorthFlag As String = ""
        ' Tags 16 and 17 are the direction reference and the direction in degrees; if either is
        ' missing, Direction stays at -9999, which printMarker and setThumbnailPosition test for.
        m = Array.IndexOf(propertyIds, 16)
        If m = -1 Then
            retExif.Direction = -9999
        Else '0x10-0x11

            cPropItem = bmp.PropertyItems(m)
            DirectionNorthFlag = ASCtoStr(cPropItem.Value)

            m = Array.IndexOf(propertyIds, 17)
            If m = -1 Then
                retExif.Direction = -9999
            Else
                cPropItem = bmp.PropertyItems(m)
                retExif.Direction = RationalToSingle(cPropItem.Value, 0)

            End If
        End If
        ' The thumbnail is a separate scaled copy, so it outlives the Dispose of the full image
        ' that follows.
        If retExif.GPSflag = True Then thumbBmp = getThumbBMP(bmp)
        bmp.Dispose()

        Return retExif

    End Function

    ''' <summary>
    ''' Scales the longer side to thumbS and keeps the aspect ratio: 4000x3000 gives 200x150, and
    ''' 3000x4000 gives 150x200.
    ''' </summary>
    Private Function getThumbBMP(ByRef bmp As Bitmap) As Bitmap
        Dim thSize As Size
        If bmp.Size.Width < bmp.Size.Height Then
            thSize = New Size(bmp.Size.Width * (thumbS / bmp.Size.Height), thumbS)
        Else
            thSize = New Size(thumbS, bmp.Size.Height * (thumbS / bmp.Size.Width))

        End If

        getThumbBMP = New Bitmap(bmp, thSize.Width, thSize.Height)
    End Function

    ''' <summary>
    ''' Drops every zero byte, not only the terminator, and maps each remaining byte through Chr.
    ''' </summary>
    Private Function ASCtoStr(ByVal asciiBytes As Byte()) As String
        Dim retAns As String = ""
        For Each a As Byte In asciiBytes
            If a <> 0 Then retAns = retAns & Chr(a)
        Next
        Return retAns
    End Function

    ''' <summary>
    ''' A rational is a 32-bit numerator followed by a 32-bit denominator, both read here as signed.
    ''' Numerator 3551 over 100 gives 35.51; a zero denominator yields Infinity or NaN from Single
    ''' division.
    ''' </summary>
    Private Function RationalToSingle(ByVal val As Byte(), ByVal ofs As Integer) As Single
        Dim f As Single
        f = BitConverter.ToInt32(val, ofs)
        Dim fb As Single = BitConverter.ToInt32(val, ofs + 4)
        Return f / fb
    End Function
#End Region

#Region "ドラッグ＆ドロップ、クリック等の処理"
    ''' <summary>
    ''' Only file drops get the Copy effect; anything else is refused and DragDrop is not raised.
    ''' </summary>
    Private Sub picMap_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles picMap.DragEnter
        '既ファイルドロップ時のみ有効
        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub picMap_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles picMap.DragDrop
        ' Every dropped path is passed on; getJpegFileData filters them by extension.
        Dim fileName As String() = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        getJpegFileData(fileName)
    End Sub

    ''' <summary>
    ''' Only the left button starts the press/drag state; a right press leaves the state at up.
    ''' </summary>
    Private Sub picMap_MouseDown(sender As Object, e As MouseEventArgs) Handles picMap.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            mousePointingSituation = mousePointingSituations.down
            mouseDownPosition = e.Location
        End If

    End Sub

    ''' <summary>
    ''' The Static values persist between calls: saveNearP is the last hovered index set joined with
    ''' commas, and mov_FP is the last drag point, so unchanged moves do no work.
    ''' </summary>
    Private Sub picMap_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picMap.MouseMove
        Static saveNearP As String = ""
        Static mov_FP As Point
        Select Case mousePointingSituation
            Case mousePointingSituations.up
                If picLockF = True Then Return

                ' Hit testing uses the Visible and ScreenPosition values written by the last
                ' printMap.
                NearP = getNearestPicPoint(e.Location)
                If NearP Is Nothing Then
                    If picThumbnailBox IsNot Nothing Then
                        picThumbsClear()
                        picMap.Refresh()
                    End If
                    saveNearP = ""
                    selectingFileNumber = -1
                Else
                    selectingFileNumber = NearP(0)
                    ' Thumbnails are rebuilt only when the set changes, for example from "3" to
                    ' "3,7".
                    If saveNearP <> String.Join(",", NearP) Then
                        showMultiThumbnail(e.Location)
                        saveNearP = String.Join(",", NearP)
                    End If
                End If
                ' Keeps focus on picMap so it receives MouseWheel events.
                picMap.Focus()

            Case mousePointingSituations.down '左クリックした後初めて移動
                If picLockF = True Then Return
                ' Only a real move away from the press point turns it into a drag; a press and
                ' release on the same spot stays down and is treated as a click in MouseUp.
                If e.Location.Equals(mouseDownPosition) = False Then
                    ' Called once at the start of a drag, before any DragPicture, and paired with
                    ' DisposeBackCanvasPictureImage on release.
                    picMapImageOperation.getPictureImage()
                    mov_FP = e.Location
                    mousePointingSituation = mousePointingSituations.downAndMove
                End If

            Case mousePointingSituations.downAndMove
                If e.Location.Equals(mov_FP) = False Then
                    picMapImageOperation.DragPicture(e.Location, mouseDownPosition)
                    mov_FP = e.Location
                End If

        End Select
    End Sub

    Private Sub picMap_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picMap.MouseUp
        Dim UpPosition As Point = e.Location
        Dim Yp1 As PointF
        Dim YP2 As PointF
        Dim PN As Integer

        If mousePointingSituation = mousePointingSituations.downAndMove Then

            Select Case e.Button
                Case Windows.Forms.MouseButtons.Left
                    If mousePointingSituation = mousePointingSituations.downAndMove Then
                        picMapImageOperation.DisposeBackCanvasPictureImage()
                        ' Both screen points are converted to map coordinates and the view is
                        ' shifted by their difference, so the map follows the cursor: if the press
                        ' maps to X 100 and the release to X 120, the view moves by -20.
                        Yp1 = ScrData.getSRXY(mouseDownPosition)
                        YP2 = ScrData.getSRXY(UpPosition)
                        ScrData.ScrView.Offset(Yp1.X - YP2.X, Yp1.Y - YP2.Y)
                        printMap()
                    End If
                Case Windows.Forms.MouseButtons.Right
                    ' A right release during a drag drops the drag canvas and redraws without
                    ' moving the view.
                    picMapImageOperation.DisposeBackCanvasPictureImage()
                    printMap()
            End Select

        ElseIf mousePointingSituation = mousePointingSituations.down Then
            ' A click without a move: a single marker opens its picture at once, while several
            ' markers toggle the lock.
            If NearP IsNot Nothing Then
                PN = NearP.Length
                Select Case PN
                    ' getNearestPicPoint returns Nothing rather than an empty array, so this case
                    ' does nothing.
                    Case 0
                    Case 1
                        selectingFileNumber = NearP(0)
                        showPictureForm(NearP, 0)
                    Case Else
                        picLockF = Not picLockF
                        If picLockF = True Then
                            ' Matches the number of labels showMultiThumbnail created, so indexing
                            ' stays within lblThumbnailTitle.
                            If ThumbPrintMax < PN Then PN = ThumbPrintMax

                            For i As Integer = 0 To PN - 1
                                lblThumbnailTitle(i).BackColor = Color.GreenYellow

                            Next
                        End If
                End Select
            End If
        End If

        ' Every release returns the state to up, whichever branch ran.
        mousePointingSituation = mousePointingSituations.up
    End Sub

    Private Sub picMap_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picMap.MouseWheel
        ' The helper adjusts ScrData for the zoom, and the map is then redrawn in full.
        picMapImageOperation.pictureBoxMouseWheel(e.Location, e.Delta, ScrData)
        printMap()
    End Sub

#End Region

#Region "写真のサムネイル表示"
    ''' <summary>
    ''' Tag holds the thumbnail's index, so the hovered picture and its label come to the front of
    ''' any overlapping pair. sender.tag is resolved late-bound.
    ''' </summary>
    Private Sub picThumbnail_Mousemove(sender As Object, e As MouseEventArgs)
        Dim n As Integer = sender.tag
        picThumbnailBox(n).BringToFront()
        lblThumbnailTitle(n).BringToFront()
        Me.picMap.Refresh()
    End Sub

    Private Sub picThumbnail_click(sender As Object, e As EventArgs)
        ' Thumbnails were built from NearP in order, so Tag is also the position within NearP at
        ' which the dialog opens.
        showPictureForm(NearP, sender.tag)
    End Sub

    ''' <summary>
    ''' 写真ウィンドウを開く。大きさと分割位置は次回に引き継ぐ
    ''' </summary>
    Private Sub showPictureForm(ByVal PicNumbers() As Integer, ByVal index As Integer)
        Dim picForm As New frmPicture
        picForm.ShowDialog(Me, pictureFileList, PicNumbers, index, frmPictureSize, frmPictureSplitterDistance)
        picForm.getResults(frmPictureSize, frmPictureSplitterDistance)
        ' ShowDialog does not dispose a form, so it is disposed here once its results have been
        ' read.
        picForm.Dispose()
    End Sub

    ''' <summary>
    ''' Builds one PictureBox and Label pair per nearby marker, up to ThumbPrintMax, places each
    ''' pair beside its marker, pushes crowded labels farther out, adds them to picMap and then sets
    ''' their stacking order.
    ''' </summary>
    Private Sub showMultiThumbnail(ByVal MousePos As Point)
        Dim PN As Integer = NearP.Length

        If ThumbPrintMax < PN Then PN = ThumbPrintMax
        picThumbsClear()
        ' NearP is non-empty whenever this runs, so PN is at least 1.
        ReDim picThumbnailBox(PN - 1)
        ReDim lblThumbnailTitle(PN - 1)

        For n As Integer = 0 To PN - 1
            picThumbnailBox(n) = New PictureBox
            lblThumbnailTitle(n) = New Label
            With picThumbnailBox(n)
                .BorderStyle = BorderStyle.FixedSingle
                .Tag = n
                If PN > 0 Then
                    AddHandler .Click, AddressOf picThumbnail_click
                    AddHandler .MouseMove, AddressOf picThumbnail_Mousemove
                End If
            End With

            With lblThumbnailTitle(n)
                .BorderStyle = BorderStyle.FixedSingle
                .BackColor = Color.FromArgb(230, 255, 230)
                .AutoSize = False
                .Tag = n
                .TextAlign = ContentAlignment.MiddleCenter
                If PN > 0 Then
                    AddHandler .Click, AddressOf picThumbnail_click
                    AddHandler .MouseMove, AddressOf picThumbnail_Mousemove
                End If

            End With

            ' Sets the image, size and caption and gives the first position around the marker.
            showThumbnail(pictureFileList(NearP(n)), picThumbnailBox(n), lblThumbnailTitle(n))
        Next

        'ラベルの位置計算
        '一つに近づきすぎているのを振り分ける。重ねてはいいようだが、ラベルが重なりすぎるのはだめなようだ。
        Dim dis As Single
        ' Every pair is compared using current positions, so a label moved earlier is checked
        ' again at its new place. With a label 20 pixels high, labels closer than 40 pixels cause
        ' the later one to be placed again with ratio 1.5.
        For i As Integer = 0 To PN - 1 - 1
            For k As Integer = i + 1 To PN - 1
                dis = spatial.Distance(lblThumbnailTitle(i).Location, lblThumbnailTitle(k).Location)
                If dis < lblThumbnailTitle(0).Height * 2 Then
                    setThumbnailPosition(pictureFileList(NearP(k)).ScreenPosition, picThumbnailBox(k), lblThumbnailTitle(k), pictureFileList(NearP(k)).Exif.Direction, 1.5)
                End If
            Next

        Next

        '追加
        Me.picMap.Controls.AddRange(picThumbnailBox)
        ' Both arrays become children of picMap, and picThumbsClear removes them by clearing
        ' picMap.Controls.
        Me.picMap.Controls.AddRange(lblThumbnailTitle)


        '画像を上にあるのを手前に表示
        Dim sr As New clsSortingSearch(VariantType.Integer)
        Dim sn As Integer

        For n As Integer = 0 To PN - 1
            sr.Add(lblThumbnailTitle(n).Top)
        Next
        sr.AddEnd()
        For n As Integer = 0 To PN - 1
            sn = sr.DataPosition(n)
            picThumbnailBox(sn).BringToFront()
            lblThumbnailTitle(sn).BringToFront()
            picThumbnailBox(sn).Refresh()
            lblThumbnailTitle(sn).Refresh()
        Next
        Me.picMap.Refresh()

    End Sub

    Private Sub showThumbnail(ByRef printFile As PictureFileListInfo, ByRef picBox As PictureBox, ByRef picLabel As Label)
        ' Works on a clone, so rotating never changes the stored thumbnail; picThumbsClear
        ' disposes the clone.
        Dim bmp1 As Bitmap = printFile.ThumbsBMP.Clone

        'bmp1を回転
        Select Case printFile.rotation
            Case 0
            Case 1
                bmp1.RotateFlip(RotateFlipType.Rotate90FlipNone)
            Case 2
                bmp1.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case 3
                bmp1.RotateFlip(RotateFlipType.Rotate270FlipNone)

        End Select

        '写真のイメージをピクチャボックスに設定
        With picBox
            ' The box takes the rotated size, so width and height swap after a 90 or 270 degree
            ' turn.
            .Width = bmp1.Width
            .Height = bmp1.Height
            .BorderStyle = BorderStyle.FixedSingle
            .Image = bmp1
        End With

        '文字列
        With picLabel
            ' A picture with no date shows Date.MinValue here.
            .Text = printFile.Exif.time.ToString & " 撮影"
            .Width = picBox.Width
            .BorderStyle = BorderStyle.FixedSingle
        End With

        setThumbnailPosition(printFile.ScreenPosition, picBox, picLabel, printFile.Exif.Direction, 1)

        ' Kept hidden until placed, so the pair is never drawn at its default location.
        picLabel.Visible = True   '位置決め終わって初めて表示
        picBox.Visible = True
    End Sub

    ''' <summary>
    ''' Places the picture and label as one block whose centre lies thumbDistance plus picMarkerSize
    ''' from the marker: an upward offset rotated through spatial.Trans2D. Example: a 200x150
    ''' picture under a 20-pixel label gives bwh 170 and a half diagonal of 131, so the offset
    ''' before rotation is (0, -151).
    ''' </summary>
    Private Sub setThumbnailPosition(ByVal centerP As Point, ByRef pic As PictureBox, ByRef lbl As Label, ByVal rotate As Single, ByVal rratio As Single)
        Dim bwh As Integer
        Dim pp As Point

        Dim thumbDistance As Integer
        bwh = pic.Height + lbl.Height
        thumbDistance = Math.Sqrt(pic.Width ^ 2 + bwh ^ 2) / 2 * rratio
        ' Without a direction, a fixed angle of 45 times rratio is used, and the distance is
        ' divided back so only the angle changes when the pair is respread.
        If rotate = -9999 Then
            rotate = 45 * rratio
            thumbDistance = thumbDistance / rratio
        End If
        pp = spatial.Trans2D(New Point(0, -thumbDistance - picMarkerSize), rotate)

        ' Moves the offset to the marker's screen point, then back by half the block so pp becomes
        ' the block's top-left corner.
        pp.Offset(centerP)  '座標軸の移動
        pp.Offset(-pic.Width / 2, -bwh / 2)

        pic.Left = pp.X
        ' The picture sits under the label, moved up one pixel so the two borders share a line.
        pic.Top = pp.Y + lbl.Height - 1

        lbl.Top = pp.Y
        lbl.Left = pp.X

    End Sub

    ''' <summary>
    ''' Linear scan of the visible markers strictly inside picMarkerSize pixels of the cursor,
    ''' returned in list order. With no pictures the array is empty, the loop does not run and
    ''' Nothing is returned.
    ''' </summary>
    Private Function getNearestPicPoint(ByVal MousePos As Point) As Integer()
        Dim SDisMax As Single = picMarkerSize
        Dim sdis As Single
        Dim n As Integer = 0
        Dim np() As Integer

        ReDim np(pictureFileNum - 1)
        For i As Integer = 0 To pictureFileNum - 1
            With pictureFileList(i)
                If .Visible = True Then
                    sdis = spatial.Distance(.ScreenPosition, MousePos)
                    If sdis < SDisMax Then
                        np(n) = i
                        n += 1
                    End If
                End If

            End With
        Next
        If n = 0 Then
            Return Nothing
        End If

        ' Trims the array to the n matches found.
        ReDim Preserve np(n - 1)
        Return np

    End Function
#End Region

#Region "地図描画"
    ''' <summary>
    ''' Redraws everything into a new bitmap, first the tiles and then the markers. It also rewrites
    ''' every entry's Visible and ScreenPosition, which hover and click detection depend on, and
    ''' then replaces picMap.Image.
    ''' </summary>
    Private Sub printMap()
        ' A minimized form gives a zero size, and a Bitmap cannot be created with a zero
        ' dimension.
        If picMap.Width = 0 Or picMap.Height = 0 Then Exit Sub
        Dim mapImage As New Bitmap(picMap.Width, picMap.Height)
        Dim mg As Graphics

        ' Scale is recomputed from the current box size before any coordinate conversion below.
        ScrData.Set_PictureBox_and_CulculateMul(picMap)


        mg = Graphics.FromImage(mapImage)
        ' AndAlso keeps PrintTMS from running when tiles are hidden; a False result means no tiles
        ' were drawn at this scale, so a hint to zoom in is drawn instead.
        If TileMapView.Visible = True AndAlso TileMap.PrintTMS(mg, TileMapView.TileMapDataSet, TileMapView.AlphaValue, MapData, ScrData) = False Then
            Using hintFont As New Font(Me.Font.FontFamily, 15, FontStyle.Bold, GraphicsUnit.Pixel)
                mg.DrawString(cboBackImage.Text & "を表示するには、さらに拡大してください。", hintFont, Brushes.Blue, 10.0!, 10.0!)
            End Using
        End If

        For i = 0 To pictureFileNum - 1
            With pictureFileList(i)
                ' Reset first, so pictures with no GPS data or outside the view are left out of
                ' hit testing.
                .Visible = False
                If .Exif.GPSflag = True Then
                    Dim xxyy As Point
                    xxyy = ScrData.getSxSy(.Exif.LatLon.toPointF, MapData.Map)
                    ' Only points inside the visible screen area get a marker and become
                    ' hoverable.
                    If ScrData.MapScreen_Scale.Contains(xxyy) = True Then
                        .Visible = True
                        .ScreenPosition = xxyy
                        printMarker(mg, pictureFileList(i))
                    End If
                End If
            End With

        Next
        ' The old image is disposed before the new one replaces it, so each redraw frees the
        ' previous bitmap.
        mg.Dispose()


        'ｸﾞﾗﾌｨｸｽを解放
        If picMap.Image IsNot Nothing Then picMap.Image.Dispose()


        'イメージを貼り付け
        picMap.Image = mapImage

        picMap.Refresh()


    End Sub

    ''' <summary>
    ''' With a known direction, draws the DirMarker arrow rotated by it and scaled by
    ''' picMarkerSize/100; otherwise draws a pink circle.
    ''' </summary>
    Private Sub printMarker(ByRef g As Graphics, ByRef picfile As PictureFileListInfo)
        Dim redBrush As New SolidBrush(Color.Red)
        Dim pinkBrush As New SolidBrush(Color.LightPink)
        Dim blackPen As New Pen(Color.Black)

        Dim WQ() As Point
        Dim rr As Integer
        Dim mp As Point = picfile.ScreenPosition
        Dim i As Integer
        Dim ws As Point

        If picfile.Exif.Direction <> -9999 Then

            ReDim WQ(DirMarker.Length - 1)
            For i = 0 To DirMarker.Length - 1
                ws = spatial.Trans2D(DirMarker(i), picfile.Exif.Direction)
                ' Scaling follows the rotation; with picMarkerSize 20, a coordinate of 50 becomes
                ' 10 and the tip at -100 becomes -20.
                ws.X = ws.X * picMarkerSize / 100
                ws.Y = ws.Y * picMarkerSize / 100
                WQ(i) = mp
                WQ(i).Offset(ws)
            Next
            g.FillPolygon(redBrush, WQ)
            g.DrawPolygon(blackPen, WQ)
        Else
            ' With picMarkerSize 20, the radius is 13 pixels.
            rr = picMarkerSize * 0.65
            mp.Offset(-rr, -rr)
            g.FillEllipse(pinkBrush, mp.X, mp.Y, rr * 2, rr * 2)
            g.DrawEllipse(blackPen, mp.X, mp.Y, rr * 2, rr * 2)
        End If

        pinkBrush.Dispose()
        redBrush.Dispose()
        blackPen.Dispose()
    End Sub

#End Region

#Region "初期表示、基本操作"
    ''' <summary>
    ''' Appends the GPS-tagged JPEGs from the list to pictureFileList, then fits the view around
    ''' every loaded picture, including earlier loads, and redraws.
    ''' </summary>
    Private Sub getJpegFileData(ByVal fileNameList() As String)
        Dim sc_diff As Single
        Dim cnt As Integer = 0
        Dim sx2sy2 As RectangleF
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Preserve keeps the earlier entries; the new size leaves one more slot than the most this
        ' call can fill.
        ReDim Preserve pictureFileList(pictureFileNum + fileNameList.Length)
        With ProgressBar
            .Top = Me.picMap.Top
            .Left = 0
            .Minimum = 0
            .Maximum = fileNameList.Length
            .Visible = True
        End With
        ' The form is disabled so input handled during DoEvents cannot start another load or act
        ' on the list while it grows.
        Me.Enabled = False

        Dim extName As String
        For i As Integer = 0 To fileNameList.Length - 1
            ProgressBar.Value = i
            ' Pumping messages on every second file keeps the progress bar repainting.
            If i Mod 2 = 0 Then Application.DoEvents()
            ' UCase lets ".jpg" and ".Jpeg" match as well.
            extName = UCase(Path.GetExtension(fileNameList(i)))
            If extName = ".JPG" Or extName = ".JPEG" Then
                Dim retExif As strExifProperty
                ' The thumbnail goes straight into the next free slot; a file without GPS data
                ' does not advance cnt, so the next file reuses that slot.
                retExif = getExifProperty(fileNameList(i), pictureFileList(pictureFileNum + cnt).ThumbsBMP)
                If retExif.GPSflag = True Then
                    With pictureFileList(pictureFileNum + cnt)
                        .filename = fileNameList(i)
                        .Exif = retExif
                        ' Projected with the map's coordinate mode and projection, set up in
                        ' Form1_Load.
                        .MapPos = spatial.Get_Converted_XY(.Exif.LatLon.toPointF, MapData.Map)
                        ' EXIF orientations 1 to 8 become quarter turns, and the mirrored values
                        ' share their rotation: 6 gives 1, a 90 degree clockwise turn in
                        ' showThumbnail. Other values leave rotation unchanged.
                        Select Case .Exif.Orientation
                            Case 1, 2  'オリジナル
                                .rotation = 0
                            Case 3, 4  '正逆改
                                .rotation = 2
                            Case 5, 6  '90度
                                .rotation = 1
                            Case 7, 8  '270度
                                .rotation = 3
                        End Select
                    End With
                    cnt += 1
                End If
            End If
        Next

        Me.Enabled = True
        ProgressBar.Visible = False

        ' With no new pictures, pictureFileNum and the view stay as they were.
        If cnt = 0 Then
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox("位置情報付きの画像ファイルは見つかりませんでした。", MsgBoxStyle.Exclamation, AppTitle)
            Exit Sub
        Else
            Dim msp As String = "処理したファイル数:" & fileNameList.Length.ToString & vbCrLf
            msp &= "読み込んだ位置情報付きの画像ファイル数:" & cnt.ToString & vbCrLf
            MsgBox(msp, MsgBoxStyle.OkOnly, AppTitle)
        End If

        pictureFileNum += cnt
        ' Starts from a zero-size rectangle at the first picture and grows it to enclose every
        ' loaded picture.
        sx2sy2 = New RectangleF(pictureFileList(0).MapPos, New Size(0, 0))
        If pictureFileNum > 1 Then
            For i As Integer = 1 To pictureFileNum - 1
                sx2sy2 = spatial.Get_Circumscribed_Rectangle(pictureFileList(i).MapPos, sx2sy2)
            Next
        End If

        ' If all points coincide, uses half the full screen rectangle centred on that point: width
        ' W/2, shifted by -W/4.
        If sx2sy2.Width = 0 And sx2sy2.Height = 0 Then
            sx2sy2.Width = ScrData.ScrRectangle.Width / 2
            sx2sy2.Height = ScrData.ScrRectangle.Height / 2
            sx2sy2.Offset(-ScrData.ScrRectangle.Width / 4, -ScrData.ScrRectangle.Height / 4)
        End If
        Dim r As RectangleF = sx2sy2
        ' Doubles a copy until its corner-to-corner distance reaches 0.5 in Distance_Ido_Kedo's
        ' units. Because the doubling follows the test, r ends one step past the passing size; if
        ' distance grows with size, a span measuring 0.2, then 0.4, then 0.8 stops with r at eight
        ' times the start.
        Do
            sc_diff = spatial.Distance_Ido_Kedo(New PointF(r.Left, r.Bottom), New PointF(r.Right, r.Top), MapData.Map)
            r.Width *= 2
            r.Height *= 2
        Loop While sc_diff < 0.5
        ' Takes half of r, the size that passed, centred on the original rectangle's centre.
        sx2sy2 = New RectangleF(sx2sy2.X + sx2sy2.Width / 2 - r.Width / 4, sx2sy2.Y + sx2sy2.Height / 2 - r.Height / 4, r.Width / 2, r.Height / 2)

        ScrData.ScrView = sx2sy2
        printMap()

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Sets up the Mercator lat/lon map, the full extent, the marker shape, the drag helper and the
    ''' background choice, ending with one redraw.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs)
        '緯度経度、背景タイルと同じメルカトル図法
        MapData = New clsMapData
        MapData.Map.Zahyo.Mode = enmZahyo_mode_info.Zahyo_Ido_Keido
        MapData.Map.Zahyo.Projection = enmProjection_Info.prjMercator

        '全体の範囲は日本(経度122～154、緯度20～46)
        Dim JapanRect As New RectangleF(spatial.Get_Converted_XY(New PointF(122, 46), MapData.Map), New SizeF(0, 0))
        JapanRect = spatial.Get_Circumscribed_Rectangle(spatial.Get_Converted_XY(New PointF(154, 20), MapData.Map), JapanRect)
        ScrData.init(picMap, New ScreenMargin(10, 10, 10, 10), JapanRect, False)
        ScrData.ScrRectangle = JapanRect

        '方向マーカー(上向き＝北、100でpicMarkerSize)
        DirMarker = {New Point(0, -100), New Point(50, 60), New Point(0, 30), New Point(-50, 60)}
        picMapImageOperation = New clsPictureBoxDragOrWheelImageChange(picMap)
        mousePointingSituation = mousePointingSituations.up
        picMap.AllowDrop = True

        ' Setting SelectedIndex raises SelectedIndexChanged; the "OFF" tag stops that handler from
        ' redrawing before setup ends.
        Me.Tag = "OFF"
        cboBackImage.Items.AddRange({"地理院地図（標準地図）", "電子国土基本図（オルソ画像）", "国土画像情報（第一期：1974～1978年撮影）", "オープンストリートマップ"})
        cboBackImage.SelectedIndex = 0
        Me.Tag = ""
        printMap()
    End Sub

    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Resize can fire before Load has created MapData.
        If MapData IsNot Nothing Then printMap()
    End Sub

    ''' <summary>
    ''' Shifts InnerRect, without resizing it, so that it lies inside OuterRect; bottom and right
    ''' are checked last, so a rect larger than OuterRect ends aligned to them. Example: outer 0 to
    ''' 100, inner height 30 at Y 90 becomes Y 70.
    ''' </summary>
    Private Sub getInnerRectPosition(ByRef InnerRect As Rectangle, ByVal OuterRect As Rectangle)
        '値は上書きされる
        If InnerRect.Y < OuterRect.Y Then InnerRect.Y = OuterRect.Y
        If InnerRect.X < OuterRect.X Then InnerRect.X = OuterRect.X
        If InnerRect.Bottom > OuterRect.Bottom Then InnerRect.Y = OuterRect.Bottom - InnerRect.Height
        If InnerRect.Right > OuterRect.Right Then InnerRect.X = OuterRect.Right - InnerRect.Width

    End Sub

#End Region

#Region "メニュー"
    Private Sub mnuClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuClose.Click
        Me.Close()
    End Sub

    Private Sub mnuFolder_Click(sender As Object, e As EventArgs) Handles mnuFolder.Click
        Dim Dialog As New FolderBrowserDialog

        Dialog.Description = "フォルダを指定してください。"

        'デスクトップを基点にする
        Dialog.RootFolder = Environment.SpecialFolder.Desktop

        Dialog.ShowNewFolderButton = False

        ' The first use starts in My Pictures; later ones reopen the last chosen folder.
        If SelectedFolder = "" Then
            Dialog.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        Else
            Dialog.SelectedPath = SelectedFolder
        End If

        'ダイアログを表示する
        If Dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SelectedFolder = Dialog.SelectedPath
            ' Takes every file in the top folder only; getJpegFileData picks out the JPEGs.
            Dim fs As String() = Directory.GetFiles(SelectedFolder, "*", SearchOption.TopDirectoryOnly)
            getJpegFileData(fs)
        End If
    End Sub

    Private Sub cboBackImage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBackImage.SelectedIndexChanged
        Dim backGroundImageName As String
        ' Maps the combo position to the name getTileMap_by_Name looks up; the visible combo text
        ' and the lookup names are separate strings.
        Select Case cboBackImage.SelectedIndex
            Case 0
                backGroundImageName = "国土地理院：地理院地図（標準地図）"
            Case 1
                backGroundImageName = "国土地理院：電子国土基本図（オルソ画像）"
            Case 2
                backGroundImageName = "国土地理院：国土画像情報（第一期：1974～1978年撮影）"
            Case 3
                backGroundImageName = "オープンストリートマップ"
        End Select
        TileMapView.Visible = True
        TileMapView.TileMapDataSet = TileMap.getTileMap_by_Name(backGroundImageName)
        ' Each change of background resets the opacity, folders and draw timing of the tile view.
        TileMapView.AlphaValue = 100
        TileMapView.LastUserFolder = ""
        TileMapView.LastWorldFileFolder = ""
        TileMapView.DrawTiming = -1
        ' Skipped while Form1_Load fills the combo.
        If Me.Tag <> "OFF" Then printMap()

    End Sub

    Private Sub mnuClearData_Click(sender As Object, e As EventArgs) Handles mnuClearData.Click
        Dim i As Integer
        If pictureFileNum = 0 Then
            MsgBox("画像がありません。", MsgBoxStyle.Exclamation, AppTitle)
        Else
            If MsgBox("取得している画像情報をクリアします。", MsgBoxStyle.YesNo, AppTitle) = MsgBoxResult.No Then
                Exit Sub
            End If

            ' Thumbnails go first, since their images are clones that picThumbsClear disposes
            ' itself.
            picThumbsClear()

            For i = 0 To pictureFileNum - 1
                pictureFileList(i).ThumbsBMP.Dispose()
            Next
            ' Leaves a single empty slot; the next load grows the array with Preserve.
            ReDim pictureFileList(0)
            pictureFileNum = 0
            printMap()

        End If

    End Sub

    Private Sub mnuVersion_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuVersion.Click
        Dim InfoForm As New frmVersionInfo
        InfoForm.ShowDialog(Me)
        InfoForm.Dispose()
    End Sub

    Private Sub mnuImage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuImage.Click
        Dim picInfo As New frmPictureInformation
        ' The count is passed because the array holds spare slots beyond the valid entries.
        picInfo.ShowDialog(Me, pictureFileNum, pictureFileList)
        picInfo.Dispose()
    End Sub

    Private Sub mnuWeb_Click(sender As Object, e As EventArgs) Handles mnuWeb.Click
        Process.Start("http://photomap.example/lab/software/picmap/")

    End Sub


#End Region

#Region "Enum"
    ''' <summary>
    ''' States used by the picMap mouse handlers.
    ''' </summary>
    Public Enum mousePointingSituations As Integer
        down
        move
        up
        downAndMove
    End Enum
#End Region

#Region "Form操作"

    ''' <summary>
    ''' Element 0 of the command line is the program path; the rest are shifted down and the last
    ''' slot dropped, so {exe, a.jpg, b.jpg} becomes {a.jpg, b.jpg}. This runs on Shown, after Load
    ''' has set up the map.
    ''' </summary>
    Private Sub Form1_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        Dim args() As String = System.Environment.GetCommandLineArgs

        'ファイル関連付けの場合
        If args.Length > 1 Then
            Array.Copy(args, 1, args, 0, args.Length - 1)
            ReDim Preserve args(args.Length - 2)
            getJpegFileData(args)
        End If

    End Sub

    ''' <summary>
    ''' Removes every child control of picMap, unhooks and disposes the thumbnails and labels, and
    ''' sets picThumbnailBox to Nothing, which MouseMove reads as nothing shown.
    ''' </summary>
    Private Sub picThumbsClear()
        Me.picMap.Controls.Clear()

        If picThumbnailBox Is Nothing Then Exit Sub
        For Each pThumbB As PictureBox In picThumbnailBox

            If pThumbB IsNot Nothing Then
                With pThumbB
                    RemoveHandler .Click, AddressOf picThumbnail_click
                    RemoveHandler .MouseMove, AddressOf picThumbnail_Mousemove
                    ' This is the clone from showThumbnail, so the stored ThumbsBMP is not
                    ' affected.
                    .Image.Dispose()
                    .Image = Nothing
                    .Dispose()
                End With
            End If
        Next
        For Each lbl As Label In lblThumbnailTitle
            lbl.Dispose()
        Next

        ReDim picThumbnailBox(0)
        ' Because of this, a second call returns early and does not touch the already disposed
        ' labels again.
        picThumbnailBox = Nothing

    End Sub

#End Region

#Region "Readme"

    Private Sub ReadmetxtRToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReadmetxtRToolStripMenuItem.Click
        Try
            ' Opens readme.txt from the program folder with its associated program; any failure is
            ' shown in a message box.
            Process.Start(My.Application.Info.DirectoryPath & "\readme.txt")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
#End Region
End Class
