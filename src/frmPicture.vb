''' <summary>
''' A modal viewer that shows one picture at a time, with a details table beside it and controls for
''' rotating and stepping through pictures. The caller passes the full picture list, an array of
''' indexes into that list, and a starting position in the index array. Every handler reads the
''' current entry as pictureFileList(PrintPictureNumber(SelectedIndex)), changes the navigation or
''' rotation state, and then calls showPicture, which rebuilds the table and reloads the image.
''' Rotation changes are written into the caller's list array. After the dialog closes, getResults
''' reports the window size and splitter position.
''' </summary>
Public Class frmPicture
    Private pictureFileList() As PictureFileListInfo
    Private PrintPictureNumber() As Integer
    Private SelectedIndex As Integer

    Public Overloads Sub ShowDialog(ByVal Owner As System.Windows.Forms.IWin32Window, ByRef _pictureFileList() As PictureFileListInfo, ByRef _PrintPictureNumber() As Integer, _SelectedIndex As Integer, defaultSize As Size, SplitterDistance As Integer)
        ' A zero width means no saved layout, so the designer's size and splitter position are
        ' kept.
        If defaultSize.Width <> 0 Then
            Me.Size = defaultSize
            Me.SplitContainer1.SplitterDistance = SplitterDistance
        End If

        pictureFileList = _pictureFileList
        PrintPictureNumber = _PrintPictureNumber
        SelectedIndex = _SelectedIndex

        ListView1.FullRowSelect = True
        ListView1.GridLines = True
        ListView1.View = View.Details
        ListView1.Columns.Add("項目", 120, HorizontalAlignment.Left)
        ListView1.Columns.Add("データ", 130, HorizontalAlignment.Left)

        ' With only one picture, next and previous would always wrap back to the same entry, so
        ' the navigation panel is disabled.
        If PrintPictureNumber.Length = 1 Then
            pnlPicChange.Enabled = False
        Else
            pnlPicChange.Enabled = True
        End If
        ' The first picture is loaded before the modal loop starts, so the form opens already
        ' showing it.
        showPicture()

        ' This call blocks until the form closes. getResults is meant to be called after it
        ' returns, while the form object still exists.
        Me.ShowDialog(Owner)
    End Sub

    Public Sub getResults(ByRef formSize As Size, ByRef SplitterDistance As Integer)
        formSize = Me.Size
        SplitterDistance = SplitContainer1.SplitterDistance
    End Sub


    Private Sub setListView()
        Dim i As Integer
        ' There are always exactly ten rows of label and value. When there is no GPS data, the GPS
        ' rows keep their labels with empty values, so the table layout never changes between
        ' pictures.
        Dim lv(9) As ListViewItem

        For i = 0 To 9
            lv(i) = New ListViewItem
        Next i
        ListView1.Items.Clear()

        With pictureFileList(PrintPictureNumber(SelectedIndex))
            'set Window Title
            Me.Text = .filename

            'set listView
            lv(0).Text = "ファイル名"
            lv(0).SubItems.Add(System.IO.Path.GetFileName(.filename))
            lv(1).Text = "撮影日時"
            lv(1).SubItems.Add(.Exif.time.ToString)
            lv(2).Text = "幅"
            lv(2).SubItems.Add(.Exif.Size.Width)
            lv(3).Text = "高さ"
            lv(3).SubItems.Add(.Exif.Size.Height)
            lv(4).Text = "メーカー"
            lv(4).SubItems.Add(.Exif.MakerName)
            lv(5).Text = "機種"
            lv(5).SubItems.Add(.Exif.ModelName)
            If .Exif.GPSflag Then
                lv(6).Text = "緯度"
                lv(6).SubItems.Add(.Exif.LatLon.Latitude)
                lv(7).Text = "経度"
                lv(7).SubItems.Add(.Exif.LatLon.Longitude)
                lv(8).Text = "方向"
                lv(8).SubItems.Add(clsGeneric.getDirectionString(.Exif.Direction))
                ' An altitude of -9999 is treated as absent and shown blank.
                If .Exif.Altitude <> -9999 Then
                    lv(9).Text = "高度"
                    lv(9).SubItems.Add(.Exif.Altitude)
                Else
                    lv(9).Text = "高度"
                    lv(9).SubItems.Add("")
                End If
            Else
                lv(6).Text = "緯度"
                lv(6).SubItems.Add("")
                lv(7).Text = "経度"
                lv(7).SubItems.Add("")
                lv(8).Text = "方向"
                lv(8).SubItems.Add("")
                lv(9).Text = "高度"
                lv(9).SubItems.Add("")
            End If
            ListView1.Items.AddRange(lv)

        End With

    End Sub

    Private Sub frmPicture_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' A Bitmap loaded from a file keeps that file locked until it is disposed, so the last
        ' image is released here.
        If PictureBox.Image IsNot Nothing Then
            PictureBox.Image.Dispose()
            PictureBox.Image = Nothing
        End If
    End Sub

    Private Sub frmPicture_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'make context menu
        Dim CtxPictureBox As New ContextMenuStrip

        CtxPictureBox.Items.Add("開く", Nothing, AddressOf mnuOpenPic)
        CtxPictureBox.Items.Add("右回転", Nothing, AddressOf mnuRotateRight)
        CtxPictureBox.Items.Add("左回転", Nothing, AddressOf mnuRotateLeft)
        CtxPictureBox.Items.Add("180°回転", Nothing, AddressOf mnuRotate180)
        CtxPictureBox.Items.Add("回転を元に戻す", Nothing, AddressOf mnuRotateClear)

        ' The menu is attached to the whole form, so a right-click anywhere opens it, not only on
        ' the picture.
        Me.ContextMenuStrip = CtxPictureBox

    End Sub


    Private Sub showPicture()
        setListView()

        'Set Image
        Dim bmp As Bitmap
        With pictureFileList(PrintPictureNumber(SelectedIndex))
            ' The previous bitmap is disposed before the next one is loaded, so each file is freed
            ' as the user moves on.
            If PictureBox.Image IsNot Nothing Then
                PictureBox.Image.Dispose()
                PictureBox.Image = Nothing
            End If

            Try
                bmp = New Bitmap(.filename)
            Catch ex As Exception
                ' The old image has already been cleared at this point. On failure the picture box
                ' stays empty while the table shows the new entry's details.
                MsgBox("ファイルが読み込めませんでした。" & vbCrLf & .filename, MsgBoxStyle.Exclamation)
                Exit Sub
            End Try
            ' The rotation value counts clockwise quarter-turns from 0 to 3. For example, 3 gives
            ' Rotate270. Any other value leaves the image as loaded.
            Select Case .rotation
                Case 0
                Case 1
                    bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case 2
                    bmp.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case 3
                    bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select
            PictureBox.Image = bmp
        End With
    End Sub

    Private Sub mnuOpenPic()
        Try
            ' Opens the file with the program the shell associates with its type.
            System.Diagnostics.Process.Start(pictureFileList(PrintPictureNumber(SelectedIndex)).filename)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub mnuRotate180()
        With pictureFileList(PrintPictureNumber(SelectedIndex))
            ' Adding 2 and then subtracting 4 keeps the value in range. For example, 3 becomes 5,
            ' which wraps to 1.
            .rotation = .rotation + 2
            If .rotation >= 4 Then
                .rotation = .rotation - 4
            End If
        End With
        showPicture()
    End Sub

    Private Sub mnuRotateRight()
        With pictureFileList(PrintPictureNumber(SelectedIndex))
            .rotation = .rotation + 1
            ' A right turn from 3 reaches 4, which wraps to 0.
            If .rotation = 4 Then
                .rotation = 0
            End If
        End With
        showPicture()
    End Sub

    Private Sub mnuRotateLeft()
        With pictureFileList(PrintPictureNumber(SelectedIndex))
            .rotation = .rotation - 1
            ' A left turn from 0 reaches -1, which wraps to 3.
            If .rotation = -1 Then
                .rotation = 3
            End If
        End With
        showPicture()
    End Sub
    Private Sub mnuRotateClear()
        With pictureFileList(PrintPictureNumber(SelectedIndex))
            .rotation = 0
        End With
        showPicture()
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        SelectedIndex = SelectedIndex + 1
        ' With four entries, stepping past index 3 wraps back to 0.
        If SelectedIndex = PrintPictureNumber.Length Then
            SelectedIndex = 0
        End If
        showPicture()
    End Sub

    Private Sub btnBefore_Click(sender As Object, e As EventArgs) Handles btnBefore.Click
        SelectedIndex = SelectedIndex - 1
        ' Stepping back from 0 wraps to the last entry, which is Length - 1.
        If SelectedIndex = -1 Then
            SelectedIndex = PrintPictureNumber.Length - 1
        End If
        showPicture()
    End Sub
End Class
