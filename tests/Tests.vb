Imports System.IO

''' <summary>
''' One test a job through Form1 as the program joins it, then the rules under the jobs.
''' </summary>
Public Class Tests
    Private Shared Function Photo(ByVal name As String) As String
        Return Path.Combine(DataDir, name & ".jpg")
    End Function

    ''' <summary>
    ''' Shows Form1 and pumps messages for 300 ms so its load and first map draw finish, then loads
    ''' the named photos from DataDir through Form1's own loading method.
    ''' </summary>
    Private Shared Function NewForm1(ParamArray photos() As String) As Form1
        Dim f As New Form1
        f.Show()
        Pump(300)
        ' The array is wrapped so that Invoke receives it as one argument rather than as the whole
        ' parameter list.
        If photos.Length > 0 Then CallM(f, "getJpegFileData", New Object() {photos.Select(AddressOf Photo).ToArray})
        Return f
    End Function

    Private Shared Function MenuItem(ByVal f As Form1, ByVal i As Integer, ByVal j As Integer) As ToolStripItem
        ' Picks a menu item by position: i selects the top-level menu and j the entry in its
        ' drop-down.
        Return CType(f.MainMenuStrip.Items(i), ToolStripMenuItem).DropDownItems(j)
    End Function

    Private Shared Function Pictures(ByVal f As Form1) As PictureFileListInfo()
        Return GetF(f, "pictureFileList")
    End Function

    Private Shared Function Mouse(ByVal p As Point, Optional ByVal button As MouseButtons = MouseButtons.None, Optional ByVal delta As Integer = 0) As MouseEventArgs
        ' Click count is 1; a delta of 120 is one wheel notch forward and −120 is one notch back.
        Return New MouseEventArgs(button, 1, p.X, p.Y, delta)
    End Function

    ' --- jobs ---

    Public Shared Sub Job01_Start_FillsMapListAndDrawsFirstMap()
        Dim f As Form1 = NewForm1()
        Dim cbo As ComboBox = Ctl(f, "cboBackImage")
        ' Four entries, one per tile map in clsTileMapService, with the first one preselected.
        Check(cbo.Items.Count = 4 AndAlso cbo.SelectedIndex = 0, "map list")
        Check(Ctl(f, "picMap").AllowDrop, "picMap accepts drops")
        Dim img As Bitmap = CType(Ctl(f, "picMap"), PictureBox).Image
        ' All tiles of one draw share a single zoom level, so the level is taken from the first
        ' request.
        Dim z As Integer = TileRequests(0).Split("/"c)(0)
        Check(TileRequests.Count > 0 AndAlso TileRequests.All(Function(t) t.StartsWith(z & "/")), "tiles requested at one zoom")
        Dim c As Color = img.GetPixel(img.Width \ 2, img.Height \ 2)
        ' The centre pixel must carry the colour of one of the requested tiles, which shows that
        ' tiles were drawn and not just fetched.
        Check(TileRequests.Any(Function(t) TileColor(z, t.Split("/"c)(1), t.Split("/"c)(2)).ToArgb = c.ToArgb), "tile drawn in the middle")
    End Sub

    Public Shared Sub Job02_FolderLoad_ReadsGpsPhotosAndFitsView()
        Dim f As Form1 = NewForm1()
        ' The field stands in for the chosen folder, and the queued handler presses OK in the
        ' modal window the menu opens.
        SetF(f, "SelectedFolder", DataDir)
        Handlers.Enqueue(Sub(d) ClickButton(d, "OK"))
        MenuItem(f, 0, 0).PerformClick()
        ' Five files are processed and four of them have GPS; the summary message reports both
        ' counts.
        Check(GetF(f, "pictureFileNum") = 4, "four photos with GPS")
        Check(Messages.Last.Contains("処理したファイル数:5") AndAlso Messages.Last.Contains("画像ファイル数:4"), Messages.Last)
        ' Only the first four slots are checked, because the list can be longer than
        ' pictureFileNum, as Job10 sees a length of 1 with no photos loaded.
        For Each p In Pictures(f).Take(4)
            Check(p.Visible, "marker on screen: " & p.filename)
        Next
        ' a blank-filled date reads as no date
        Check(Pictures(f).Take(4).Any(Function(p) p.filename.EndsWith("blankdate.jpg") AndAlso p.Exif.time = Date.MinValue), "blank date")
    End Sub

    Public Shared Sub Job02_FolderWithoutGps_SaysNotFound()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "picMapNoGps")
        ' Copies nogps.jpg alone into a temporary folder, so no photo there has GPS.
        Directory.CreateDirectory(dir)
        File.Copy(Photo("nogps"), Path.Combine(dir, "nogps.jpg"), True)
        Dim f As Form1 = NewForm1()
        SetF(f, "SelectedFolder", dir)
        Handlers.Enqueue(Sub(d) ClickButton(d, "OK"))
        MenuItem(f, 0, 0).PerformClick()
        Check(Messages.Last = "位置情報付きの画像ファイルは見つかりませんでした。", Messages.Last)
        Check(GetF(f, "pictureFileNum") = 0, "nothing loaded")
    End Sub

    Public Shared Sub Job03_DragDrop_LoadsDroppedPhotos()
        Dim f As Form1 = NewForm1()
        Dim data As New DataObject(DataFormats.FileDrop, New String() {Photo("tokyo"), Photo("osaka")})
        ' The allowed effects are All and the current effect is None; DragEnter must turn it into
        ' Copy for the drop to be accepted.
        Dim e As New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
        CallM(f, "picMap_DragEnter", Nothing, e)
        Check(e.Effect = DragDropEffects.Copy, "drop accepted")
        CallM(f, "picMap_DragDrop", Nothing, e)
        Check(GetF(f, "pictureFileNum") = 2, "two photos")
    End Sub

    Public Shared Sub Job04_CommandLine_LoadsPhotos()
        ' Runs this test executable again under mono with three photo paths; PICMAP_TEST_CHILD
        ' sends that process to CommandLineChild, which prints the loaded count and the messages.
        Dim psi As New ProcessStartInfo("mono", """" & Reflection.Assembly.GetExecutingAssembly.Location & """ """ & Photo("tokyo") & """ """ & Photo("osaka") & """ """ & Photo("sapporo") & """")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.EnvironmentVariables("PICMAP_TEST_CHILD") = "1"
        Dim p As Process = Process.Start(psi)
        Dim output As String = p.StandardOutput.ReadToEnd
        p.WaitForExit()
        ' Exit code 0 means three photos were loaded, and the output must also show the load
        ' summary for three.
        Check(p.ExitCode = 0 AndAlso output.Contains("画像ファイル数:3"), output)
    End Sub

    Public Shared Sub Job05_Pan_ViewFollowsCursor()
        Dim f As Form1 = NewForm1("tokyo", "osaka")
        Dim before As Point = Pictures(f)(0).ScreenPosition
        ' A drag from (300, 300) to (250, 330) moves the view by (−50, +30), so the marker must
        ' follow by the same number of pixels, within one pixel of rounding.
        CallM(f, "picMap_MouseDown", Nothing, Mouse(New Point(300, 300), MouseButtons.Left))
        CallM(f, "picMap_MouseMove", Nothing, Mouse(New Point(280, 310), MouseButtons.Left))
        CallM(f, "picMap_MouseMove", Nothing, Mouse(New Point(250, 330), MouseButtons.Left))
        Dim pic As PictureBox = Ctl(f, "picMap")
        ' While the drag is in progress, the picture box shows an image as wide as itself.
        Check(pic.Image.Width = pic.Width, "dragged image shown")
        CallM(f, "picMap_MouseUp", Nothing, Mouse(New Point(250, 330), MouseButtons.Left))
        Dim after As Point = Pictures(f)(0).ScreenPosition
        Check(Math.Abs(after.X - before.X + 50) <= 1 AndAlso Math.Abs(after.Y - before.Y - 30) <= 1, "marker moved by the drag: " & before.ToString & " -> " & after.ToString)
    End Sub

    Public Shared Sub Job06_Zoom_AroundCursor()
        Dim f As Form1 = NewForm1("tokyo", "osaka")
        ' ScrView is in map units; one notch forward halves its width, while the marker under the
        ' cursor keeps its screen position.
        Dim w As Single = GetF(f, "ScrData").ScrView.Width
        Dim p As Point = Pictures(f)(1).ScreenPosition
        CallM(f, "picMap_MouseWheel", Nothing, Mouse(p, , 120))
        Check(Math.Abs(GetF(f, "ScrData").ScrView.Width - w / 2) < 0.001, "zoomed in twice")
        Check(Spatial_Near(Pictures(f)(1).ScreenPosition, p, 1), "point under the cursor stays")
        CallM(f, "picMap_MouseWheel", Nothing, Mouse(p, , -120))
        ' One notch back restores the original width, within 0.001.
        Check(Math.Abs(GetF(f, "ScrData").ScrView.Width - w) < 0.001, "zoomed out")
    End Sub

    Private Shared Function Spatial_Near(ByVal a As Point, ByVal b As Point, ByVal d As Integer) As Boolean
        Return Math.Abs(a.X - b.X) <= d AndAlso Math.Abs(a.Y - b.Y) <= d
    End Function

    Public Shared Sub Job07_Hover_ShowsThumbnailsAndClusterLocks()
        ' Loading tokyo twice puts two markers on one spot, so hovering there finds a cluster of
        ' two.
        Dim f As Form1 = NewForm1("tokyo", "tokyo", "osaka")
        Dim picMap As Control = Ctl(f, "picMap")
        Dim p As Point = Pictures(f)(0).ScreenPosition
        CallM(f, "picMap_MouseMove", Nothing, Mouse(p))
        Dim labels = picMap.Controls.OfType(Of Label).ToList
        ' Each hovered photo gets a caption label and a thumbnail picture box on picMap.
        Check(labels.Count = 2 AndAlso picMap.Controls.OfType(Of PictureBox).Count = 2, "two thumbnails")
        ' The caption is the EXIF date followed by 撮影.
        Check(labels(0).Text = New Date(2024, 5, 1, 10, 20, 30).ToString & " 撮影", labels(0).Text)
        ' direction 90: the thumbnail lies east of the marker
        Check(picMap.Controls.OfType(Of PictureBox).First.Left > p.X, "thumbnail in the shooting direction")
        CallM(f, "picMap_MouseDown", Nothing, Mouse(p, MouseButtons.Left))
        CallM(f, "picMap_MouseUp", Nothing, Mouse(p, MouseButtons.Left))
        ' Clicking the cluster locks it: picLockF is set and the captions turn GreenYellow.
        Check(GetF(f, "picLockF") AndAlso labels.All(Function(l) l.BackColor = Color.GreenYellow), "locked")
        CallM(f, "picMap_MouseMove", Nothing, Mouse(New Point(1, 1)))
        ' While locked, moving away leaves the two labels and the two picture boxes in place, four
        ' controls in all.
        Check(picMap.Controls.Count = 4, "locked thumbnails stay")
        CallM(f, "picMap_MouseDown", Nothing, Mouse(p, MouseButtons.Left))
        CallM(f, "picMap_MouseUp", Nothing, Mouse(p, MouseButtons.Left))
        CallM(f, "picMap_MouseMove", Nothing, Mouse(New Point(1, 1)))
        ' A second click unlocks the cluster, after which moving away removes all the controls.
        Check(picMap.Controls.Count = 0, "unlocked thumbnails go")
    End Sub

    Public Shared Sub Job08_PhotoWindow_FromMarker_RotateIsKept()
        Dim f As Form1 = NewForm1("tokyo", "osaka")
        Dim p As Point = Pictures(f)(0).ScreenPosition
        ' The handler runs inside the photo window's modal loop, called from the Runner timer.
        Handlers.Enqueue(
            Sub(d)
                Check(d.Text = Photo("tokyo"), d.Text)
                Dim lv As ListView = Ctl(d, "ListView1")
                ' Ten EXIF rows, with row 8 holding the direction 90 and row 4 the maker.
                Check(lv.Items.Count = 10 AndAlso lv.Items(8).SubItems(1).Text = "90" AndAlso lv.Items(4).SubItems(1).Text = "TestMaker", "EXIF rows")
                Check(Not Ctl(d, "pnlPicChange").Enabled, "no paging for one photo")
                ' tokyo.jpg is shown 80 pixels wide, and after turning right the shown width
                ' becomes 60.
                Check(CType(Ctl(d, "PictureBox"), PictureBox).Image.Width = 80, "photo shown")
                ' Context menu item 1 turns the photo right.
                d.ContextMenuStrip.Items(1).PerformClick()
                Check(CType(Ctl(d, "PictureBox"), PictureBox).Image.Width = 60, "turned right")
                d.Close()
            End Sub)
        CallM(f, "picMap_MouseMove", Nothing, Mouse(p))
        CallM(f, "picMap_MouseDown", Nothing, Mouse(p, MouseButtons.Left))
        CallM(f, "picMap_MouseUp", Nothing, Mouse(p, MouseButtons.Left))
        ' The handler was dequeued, so the click on the marker did open a window.
        Check(Handlers.Count = 0, "photo window opened")
        ' rotation 1 is one turn right; the value set in the window ends up in Form1's list.
        Check(Pictures(f)(0).rotation = 1, "rotation kept in Form1's list")
    End Sub

    Public Shared Sub Job08_PhotoWindow_FromThumbnail_PagingWraps()
        Dim f As Form1 = NewForm1("tokyo", "tokyo", "osaka")
        Dim p As Point = Pictures(f)(0).ScreenPosition
        CallM(f, "picMap_MouseMove", Nothing, Mouse(p))
        ' The thumbnail boxes follow the order of NearP, which holds the pictureFileList indices
        ' of the hovered photos.
        Dim thumbs() As PictureBox = GetF(f, "picThumbnailBox")
        Dim nearP() As Integer = GetF(f, "NearP")
        Handlers.Enqueue(
            Sub(d)
                ' Clicking the second thumbnail opens the window at index 1, with paging enabled
                ' because two photos share the spot.
                Check(GetF(d, "SelectedIndex") = 1 AndAlso Ctl(d, "pnlPicChange").Enabled, "opened at the clicked thumbnail")
                ClickButton(Ctl(d, "pnlPicChange"), "＞＞")
                ' With two photos, next from index 1 wraps to 0 and previous from 0 wraps back to
                ' 1.
                Check(GetF(d, "SelectedIndex") = 0, "next wraps to the first")
                ClickButton(Ctl(d, "pnlPicChange"), "＜＜")
                Check(GetF(d, "SelectedIndex") = 1, "previous wraps to the last")
                ' Context menu item 3 turns the photo 180°, which is stored as rotation 2.
                d.ContextMenuStrip.Items(3).PerformClick()
                d.Close()
            End Sub)
        CallM(f, "picThumbnail_click", thumbs(1), EventArgs.Empty)
        Check(Handlers.Count = 0, "photo window opened")
        ' Only the photo shown at index 1 gets the turn, and its twin keeps rotation 0.
        Check(Pictures(f)(nearP(1)).rotation = 2 AndAlso Pictures(f)(nearP(0)).rotation = 0, "180° kept for that photo only")
    End Sub

    Public Shared Sub Job09_BackgroundMap_EachChoiceDrawsItsTiles()
        Dim f As Form1 = NewForm1("tokyo")
        ' The cache is emptied after the first draw, so each choice below must fetch its own tiles
        ' and create its own folder.
        ClearTileCache()
        Dim cbo As ComboBox = Ctl(f, "cboBackImage")
        Dim folders() As String = {"std", "seamlessphoto", "gazo1", "osm"}
        ' The order 1, 2, 3, 0 makes every choice a real change of SelectedIndex, including the
        ' return to the first map.
        For Each i As Integer In {1, 2, 3, 0}
            TileRequests.Clear()
            cbo.SelectedIndex = i
            ' TileMapView picks up the chosen map as soon as SelectedIndex changes.
            Check(GetF(f, "TileMapView").TileMapDataSet.FolderName = folders(i), "map " & i)
            If i = 2 Then
                ' the 1974-1978 photos start at zoom 10: a hint in blue instead of tiles
                Dim img As Bitmap = CType(Ctl(f, "picMap"), PictureBox).Image
                ' A zoom too low for this map requests nothing, and some pixel of row 18 between x
                ' 10 and 209 is pure blue, drawn by the hint text.
                Check(TileRequests.Count = 0 AndAlso Enumerable.Range(10, 200).Any(Function(x) img.GetPixel(x, 18).ToArgb = Color.Blue.ToArgb), "zoom-in hint")
            Else
                Check(TileRequests.Count > 0 AndAlso Directory.Exists(Path.Combine(clsTileMapService.CacheFolder, folders(i))), "tiles of map " & i)
            End If
        Next
    End Sub

    Public Shared Sub Job10_ClearData()
        Dim f As Form1 = NewForm1("tokyo", "osaka")
        MenuItem(f, 0, 1).PerformClick()
        ' Runner answers the confirmation box with OK, after which no photos remain.
        Check(Messages.Last = "取得している画像情報をクリアします。" AndAlso GetF(f, "pictureFileNum") = 0, "cleared after the confirmation")
        Check(Pictures(f).Length = 1, "list emptied")
        MenuItem(f, 0, 1).PerformClick()
        ' Clearing again with nothing loaded only reports that there are no images.
        Check(Messages.Last = "画像がありません。", Messages.Last)
    End Sub

    Public Shared Sub Job11_PhotoInformation_ListSortAndThumbnailClick()
        Dim f As Form1 = NewForm1("tokyo", "osaka", "sapporo")
        Dim opened As String = ""
        Handlers.Enqueue(
            Sub(d)
                Dim lv As ListView = Ctl(d, "ListView1")
                Check(lv.Items.Count = 3, "one row per photo")
                ' Column 2 is the date, and sorting it ascending puts sapporo first and tokyo
                ' last.
                CallM(d, "ListView1_ColumnClick", lv, New ColumnClickEventArgs(2))
                Check(lv.Items(0).SubItems(1).Text = "sapporo.jpg" AndAlso lv.Items(2).SubItems(1).Text = "tokyo.jpg", "sorted by date")
                lv.Items(1).Selected = True
                ' After sorting, the middle row is osaka, whose orientation 6 shows its thumbnail
                ' turned at 200 by 150.
                Check(CType(Ctl(d, "picThumbs"), PictureBox).Image.Size = New Size(200, 150), "thumbnail of the selected row (turned)")
                ' BeginInvoke defers the click until this handler returns, so the photo window it
                ' opens is met by the next queued handler on a later timer tick.
                d.BeginInvoke(New Action(Sub()
                                             CallM(d, "picThumbs_Click", Nothing, EventArgs.Empty)
                                             d.Close()
                                         End Sub))
            End Sub)
        Handlers.Enqueue(Sub(d)
                             opened = d.Text
                             d.Close()
                         End Sub)
        ' Top-level item 1 opens the photo information window directly, without a drop-down.
        f.MainMenuStrip.Items(1).PerformClick()
        Check(opened = Photo("osaka"), "thumbnail click opens the selected photo: " & opened)
    End Sub

    Public Shared Sub Job12_VersionInformation()
        Dim f As Form1 = NewForm1()
        Dim texts As String = ""
        Handlers.Enqueue(Sub(d)
                             ' Joins the text of every direct control of the version window.
                             texts = String.Join("|", d.Controls.Cast(Of Control).Select(Function(c) c.Text))
                             ClickButton(d, "OK")
                         End Sub)
        MenuItem(f, 2, 2).PerformClick()
        ' The title and the version come from the assembly, as frmVersionInfo fills them.
        Check(texts.Contains("写真地図") AndAlso texts.Contains("1.0.0.0"), texts)
    End Sub

    Public Shared Sub Job13_ReadmeShipsBesideTheProgram()
        ' readme.txt must be copied next to Form1's assembly.
        Check(File.Exists(Path.Combine(Path.GetDirectoryName(GetType(Form1).Assembly.Location), "readme.txt")), "readme.txt")
    End Sub

    Public Shared Sub Job15_Exit_ClosesTheWindow()
        Dim f As Form1 = NewForm1()
        MenuItem(f, 0, 2).PerformClick()
        ' Exit may dispose the form or only hide it, and either result passes.
        Check(f.IsDisposed OrElse Not f.Visible, "closed")
    End Sub

    Public Shared Sub Job16_Resize_RedrawsToNewSize()
        Dim f As Form1 = NewForm1("tokyo")
        ' Pumping lets the resize handler redraw, and the new image must match the picture box
        ' size exactly.
        f.ClientSize = New Size(500, 400)
        Pump(200)
        Dim pic As PictureBox = Ctl(f, "picMap")
        Check(pic.Image.Size = pic.Size, "map drawn at " & pic.Size.ToString)
    End Sub

    ' --- rules under the jobs ---

    Public Shared Sub Exif_ReadsDateOrientationDirectionAndGps()
        Dim f As New Form1
        Dim thumb As Bitmap = Nothing
        ' Invoke writes the thumbnail parameter back into args(1), which is how the extracted
        ' thumbnail is read afterwards.
        Dim args() As Object = {Photo("tokyo"), thumb}
        Dim e As strExifProperty = CallM(f, "getExifProperty", args)
        Check(e.GPSflag AndAlso e.time = New Date(2024, 5, 1, 10, 20, 30), "date")
        ' Latitude and longitude are compared to four decimal places.
        Check(Math.Abs(e.LatLon.Latitude - 35.681) < 0.0001 AndAlso Math.Abs(e.LatLon.Longitude - 139.767) < 0.0001, "position " & e.LatLon.Latitude & "," & e.LatLon.Longitude)
        Check(e.Direction = 90 AndAlso e.Altitude = 40 AndAlso e.MakerName = "TestMaker" AndAlso e.ModelName = "TestCam", "direction, altitude, maker")
        Check(args(1) IsNot Nothing AndAlso CType(args(1), Bitmap).Width = 200, "thumbnail")
        args = {Photo("osaka"), Nothing}
        e = CallM(f, "getExifProperty", args)
        ' −9999 marks a value missing from the EXIF, and orientation 6 is the EXIF value for a
        ' photo that must be turned right.
        Check(e.Orientation = 6 AndAlso e.Direction = -9999 AndAlso e.Altitude = -9999, "orientation, no direction")
        args = {Photo("nogps"), Nothing}
        e = CallM(f, "getExifProperty", args)
        ' A photo without GPS also yields no thumbnail.
        Check(Not e.GPSflag AndAlso args(1) Is Nothing, "no GPS, no thumbnail")
    End Sub

    Public Shared Sub Load_OrientationSetsRotation()
        Dim f As Form1 = NewForm1("tokyo", "osaka")
        ' EXIF orientation 6 becomes rotation 1, the same code as one right turn in the photo
        ' window.
        Check(Pictures(f)(0).rotation = 0 AndAlso Pictures(f)(1).rotation = 1, "orientation 6 turns right")
    End Sub

    Public Shared Sub View_OnePhotoIsCentredWithArea()
        Dim f As Form1 = NewForm1("sapporo")
        Dim v As RectangleF = GetF(f, "ScrData").ScrView
        Dim m As PointF = Pictures(f)(0).MapPos
        Check(v.Width > 0 AndAlso v.Height > 0, "view has area")
        ' A single photo gives no extent, yet the view must still get an area and be centred on
        ' that photo, within 0.001 map units.
        Check(Math.Abs(v.X + v.Width / 2 - m.X) < 0.001 AndAlso Math.Abs(v.Y + v.Height / 2 - m.Y) < 0.001, "centred on the photo")
    End Sub

    Public Shared Sub View_FitsAllPhotos()
        Dim f As Form1 = NewForm1("tokyo", "osaka", "sapporo")
        Dim v As RectangleF = GetF(f, "ScrData").ScrView
        For Each p In Pictures(f).Take(3)
            ' Each photo's map position must lie inside the view, with a tolerance of 0.0001 for
            ' rounding.
            Check(v.Left <= p.MapPos.X + 0.0001 AndAlso p.MapPos.X <= v.Right + 0.0001 AndAlso v.Top <= p.MapPos.Y + 0.0001 AndAlso p.MapPos.Y <= v.Bottom + 0.0001, "in view: " & p.filename)
        Next
    End Sub

    Public Shared Sub Spatial_MercatorProjectionAndDistance()
        Dim map As New clsMapData
        map.Map.Zahyo.Projection = enmProjection_Info.prjMercator
        Dim equator As PointF = spatial.Get_Converted_XY(New PointF(135, 0), map.Map)
        Dim north As PointF = spatial.Get_Converted_XY(New PointF(135, 60), map.Map)
        Check(equator.X = 135 AndAlso Math.Abs(equator.Y) < 0.0001, "equator")
        ' Mercator: y = ln(tan(45° + φ/2)), 60° gives 1.3170 rad = 75.46°, southward negative
        Check(Math.Abs(north.Y + 75.4612) < 0.01, "60°N at " & north.Y)
        Dim tokyo As PointF = spatial.Get_Converted_XY(New PointF(139.767, 35.681), map.Map)
        Dim osaka As PointF = spatial.Get_Converted_XY(New PointF(135.496, 34.702), map.Map)
        Dim km As Single = spatial.Distance_Ido_Kedo(tokyo, osaka, map.Map)
        ' The great-circle distance is about 403 km, so the range 395–410 leaves room for
        ' rounding.
        Check(km > 395 AndAlso km < 410, "Tokyo-Osaka " & km & " km")
        ' Screen up rotated 90° clockwise points right, and rotated 180° it points down.
        Check(spatial.Trans2D(New Point(0, -100), 90) = New Point(100, 0) AndAlso spatial.Trans2D(New Point(0, -100), 180) = New Point(0, 100), "turns clockwise")
    End Sub

    Public Shared Sub HitTest_MarkerRadius()
        Dim f As Form1 = NewForm1("tokyo", "osaka")
        Dim p As Point = Pictures(f)(1).ScreenPosition
        ' A point 19 pixels right of the marker is a hit and one 20 pixels right is not, which
        ' pins the radius between them; the result lists indices into pictureFileList.
        Dim hit() As Integer = CallM(f, "getNearestPicPoint", New Point(p.X + 19, p.Y))
        Check(hit IsNot Nothing AndAlso hit.Length = 1 AndAlso hit(0) = 1, "inside the radius")
        Check(CallM(f, "getNearestPicPoint", New Point(p.X + 20, p.Y)) Is Nothing, "outside the radius")
    End Sub

    Public Shared Sub DragOrWheel_ShownImageStaysUsable()
        Dim pic As New PictureBox With {.Size = New Size(40, 30)}
        ' Drives clsPictureBoxDragOrWheelImageChange alone with a blank Screen_info, and checks
        ' that the shown image keeps the box's 40-pixel width after each operation.
        Dim op As New clsPictureBoxDragOrWheelImageChange(pic)
        Dim scr As New Screen_info
        op.pictureBoxMouseWheel(New Point(10, 10), 120, scr)
        Check(pic.Image.Width = 40, "wheel with no image yet")
        op.pictureBoxMouseWheel(New Point(10, 10), -120, scr)
        Check(pic.Image.Width = 40, "wheel")
        op.getPictureImage()
        op.setBackCanvasSamePosition()
        Check(pic.Image.Width = 40, "same position")
        op.setGraphics(op.GetBackCanvasGrapics())
        Check(pic.Image.Width = 40, "background graphics")
    End Sub

    Public Shared Sub Screen_OnePointIsDoubled()
        Dim scr As New Screen_info
        Dim pts() As Point = scr.getSxSy(1, {New PointF(5, 5)}, False)
        ' A single input point comes back as two equal points.
        Check(pts.Length = 2 AndAlso pts(0) = pts(1), "two points")
    End Sub

    Public Shared Sub SortingSearch_GivesAddingIndexInAscendingOrder()
        Dim sr As New clsSortingSearch(VariantType.Integer)
        For Each v In {30, 10, 20}
            sr.Add(v)
        Next
        sr.AddEnd()
        ' The values 30, 10, 20 are added at positions 0, 1, 2, so ascending 10, 20, 30 come from
        ' positions 1, 2, 0.
        Check(sr.DataPosition(0) = 1 AndAlso sr.DataPosition(1) = 2 AndAlso sr.DataPosition(2) = 0, "order")
    End Sub

    Public Shared Sub Tiles_PixelComesFromCoveringTile_SecondDrawFromCache()
        ClearTileCache()
        Dim f As Form1 = NewForm1("tokyo")
        Dim z As Integer = TileRequests.Last.Split("/"c)(0)
        ' a known place away from the marker: Mt. Fuji
        Dim lat As Double = 35.3606, lon As Double = 138.7274
        ' These are the same tile formulas clsTileMapService uses, so x and y name the tile that
        ' covers Mt. Fuji at the drawn zoom.
        Dim n As Integer = 2 ^ z
        Dim x As Integer = Math.Floor((lon + 180) / 360 * n)
        Dim y As Integer = Math.Floor((1 - Math.Log(Math.Tan(lat * Math.PI / 180) + 1 / Math.Cos(lat * Math.PI / 180)) / Math.PI) / 2 * n)
        ' The place goes to the screen by the same conversion as the markers, and that pixel must
        ' have the covering tile's colour.
        Dim p As Point = GetF(f, "ScrData").getSxSy(New PointF(lon, lat), GetF(f, "MapData").Map)
        Dim img As Bitmap = CType(Ctl(f, "picMap"), PictureBox).Image
        Check(img.GetPixel(p.X, p.Y).ToArgb = TileColor(z, x, y).ToArgb, "pixel from tile " & z & "/" & x & "/" & y)
        Dim count As Integer = TileRequests.Count
        ' Redrawing with a filled cache must send no new requests.
        CallM(f, "printMap")
        Check(TileRequests.Count = count, "second draw from the cache")
    End Sub

    Public Shared Sub Tiles_FailedTileStaysBlankOthersDrawn()
        ClearTileCache()
        Dim f As Form1 = NewForm1("tokyo")
        ' The last tile requested is made to fail, and the cache is cleared so that the redraw
        ' really asks for it again.
        FailTile = TileRequests.Last
        ClearTileCache()
        CallM(f, "printMap")
        Dim img As Bitmap = CType(Ctl(f, "picMap"), PictureBox).Image
        Dim drawn As Integer = 0, blank As Integer = 0
        For px As Integer = 0 To img.Width - 1 Step 16
            For py As Integer = 0 To img.Height - 1 Step 16
                ' Sampling every 16 pixels: alpha 0 means nothing was drawn there, so the failed
                ' tile leaves a transparent square while most samples come from the other tiles.
                If img.GetPixel(px, py).A = 0 Then blank += 1 Else drawn += 1
            Next
        Next
        Check(blank > 0 AndAlso drawn > blank, "blank " & blank & ", drawn " & drawn)
    End Sub

    Public Shared Sub Tiles_ZoomedOutPastRange_DrawsNothing()
        Dim f As Form1 = NewForm1()
        Dim tms As clsTileMapService = GetF(f, "TileMap")
        ' At the initial view the computed zoom is below this map's MinZoom of 10, so PrintTMS
        ' must return False before fetching anything.
        Dim old1974 As strTileMapData_Info = tms.getTileMap_by_Name("国土地理院：国土画像情報（第一期：1974～1978年撮影）")
        TileRequests.Clear()
        Using bmp As New Bitmap(100, 100), g As Graphics = Graphics.FromImage(bmp)
            Check(Not tms.PrintTMS(g, old1974, 100, GetF(f, "MapData"), GetF(f, "ScrData")), "False below zoom 10")
        End Using
        Check(TileRequests.Count = 0, "no request")
    End Sub

    Public Shared Sub Generic_DirectionStringAndAttDataTypeRoundTrip()
        ' The expected text for 123.5 uses Single's own ToString, so the check holds whatever
        ' decimal sign the culture uses.
        Check(clsGeneric.getDirectionString(123.5) = (123.5F).ToString AndAlso clsGeneric.getDirectionString(-9999) = "", "direction text")
        For Each t As enmAttDataType In [Enum].GetValues(GetType(enmAttDataType))
            Dim a As New clsMapData.strMPObjDefAttData_Info With {.Title = "人口", .Unit = "人"}
            ' Setting AttDataType and reading it back from an ordinary unit must give the same
            ' value for every member of enmAttDataType.
            a.AttDataType = t
            Check(a.AttDataType = t, "round trip " & t.ToString)
        Next
    End Sub
End Class
