''' <summary>
''' Shows a dialog that lists each picture's EXIF data in a ListView and previews the selected
''' picture's thumbnail. ShowDialog fills one row per picture and then opens the form modally. The
''' row's "No" text is the 1-based position in pictureFileList, so a row still maps back to its
''' picture after the list is re-sorted. Clicking a column header sorts by that column with a
''' comparer that holds one compare mode per column. Selecting a row shows its thumbnail, turned to
''' the picture's rotation. Clicking the thumbnail opens that picture in frmPicture.
''' </summary>
Public Class frmPictureInformation
    Private pictureFileNum As Integer
    Private pictureFileList() As PictureFileListInfo
    Dim listViewItemSorter As clsListViewItemComparer

    Public Sub New()
        InitializeComponent()
        AddHandler picThumbs.Click, AddressOf picThumbs_Click
    End Sub

    Private Sub frmPictureInformation_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' リストの設定
        ListView1.FullRowSelect = True
        ListView1.GridLines = True
        ListView1.Sorting = SortOrder.Ascending

        ListView1.View = View.Details

        ' ヘッダ項目の追加
        ListView1.Columns.Add("No", 30, HorizontalAlignment.Left)
        ListView1.Columns.Add("ファイル名", 150, HorizontalAlignment.Left)
        ListView1.Columns.Add("撮影日時", 120, HorizontalAlignment.Left)
        ListView1.Columns.Add("幅", 50, HorizontalAlignment.Left)
        ListView1.Columns.Add("高さ", 50, HorizontalAlignment.Left)
        ListView1.Columns.Add("メーカー", 100, HorizontalAlignment.Left)
        ListView1.Columns.Add("機種", 100, HorizontalAlignment.Left)
        ListView1.Columns.Add("緯度", 100, HorizontalAlignment.Left)
        ListView1.Columns.Add("経度", 100, HorizontalAlignment.Left)
        ListView1.Columns.Add("方向", 50, HorizontalAlignment.Left)
        ListView1.Columns.Add("高度", 50, HorizontalAlignment.Left)

        'ソート定義の初期化
        listViewItemSorter = New clsListViewItemComparer
        ' Has one mode per column, in the same order as the headers above, so 11 entries in all. A
        ' column added to the list needs a matching mode here.
        listViewItemSorter.ColumnModes = _
        New clsListViewItemComparer.ComparerMode() _
            {clsListViewItemComparer.ComparerMode.Integer, _
             clsListViewItemComparer.ComparerMode.String, _
             clsListViewItemComparer.ComparerMode.DateTime, _
             clsListViewItemComparer.ComparerMode.Integer, _
             clsListViewItemComparer.ComparerMode.Integer, _
             clsListViewItemComparer.ComparerMode.String, _
             clsListViewItemComparer.ComparerMode.String, _
             clsListViewItemComparer.ComparerMode.Single, _
             clsListViewItemComparer.ComparerMode.Single, _
             clsListViewItemComparer.ComparerMode.Single, _
             clsListViewItemComparer.ComparerMode.Single}

        ' ListView にソートを設定します。
        Me.ListView1.ListViewItemSorter = listViewItemSorter

        'コラムクリックのイベントを登録
        AddHandler ListView1.ColumnClick, _
            New ColumnClickEventHandler(AddressOf Me.ListView1_ColumnClick)

    End Sub

    ''' <summary>
    ''' Rows are built from the first _pictureFileNum entries, so that count must not exceed the
    ''' array length. The base ShowDialog is called at the end, so this call blocks until the dialog
    ''' closes.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByVal Owner As System.Windows.Forms.IWin32Window, ByVal _pictureFileNum As Integer, ByRef _pictureFileList() As PictureFileListInfo)
        pictureFileNum = _pictureFileNum
        pictureFileList = _pictureFileList

        For i As Integer = 0 To pictureFileNum - 1
            Dim item As ListViewItem = New ListViewItem

            With item
                ' This number is the only link back to the picture. For example, row "3" refers to
                ' pictureFileList(2).
                .Text = (i + 1).ToString

                With pictureFileList(i)
                    item.SubItems.Add(System.IO.Path.GetFileName(.filename))
                    item.SubItems.Add(.Exif.time.ToString())

                    item.SubItems.Add(.Exif.Size.Width)
                    item.SubItems.Add(.Exif.Size.Height)

                    item.SubItems.Add(.Exif.MakerName)
                    item.SubItems.Add(.Exif.ModelName)

                    ' GPSフラグが立っている場合
                    If .Exif.GPSflag = True Then
                        item.SubItems.Add(.Exif.LatLon.Latitude)
                        item.SubItems.Add(.Exif.LatLon.Longitude)
                        item.SubItems.Add(clsGeneric.getDirectionString(.Exif.Direction))
                        '高度の値が異常な場合
                        If .Exif.Altitude <> -9999.0F Then
                            item.SubItems.Add(.Exif.Altitude)
                        Else
                            item.SubItems.Add("")
                        End If
                    Else
                        item.SubItems.Add("")
                        item.SubItems.Add("")
                        item.SubItems.Add("")
                        item.SubItems.Add("")
                    End If
                End With
            End With

            ' ListViewに追加
            ListView1.Items.Add(item)
        Next

        ShowDialog(Owner)
    End Sub

    ' クリックされた列ヘッダを渡して _
    ' ListViewItemComparer の SortColumn に設定するとともに、_
    ' Sort メソッドを呼び出してリストビューをソートします。 
    Private Sub ListView1_ColumnClick(ByVal sender As Object, _
    ByVal e As ColumnClickEventArgs)
        ' The comparer reads Column when comparing, so it must be set before Sort runs.
        Me.listViewItemSorter.Column = e.Column
        Me.ListView1.Sort()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        ' 選択されているものがない時は戻る
        If ListView1.SelectedItems.Count = 0 Then
            Return
        End If

        ' The selected row's "No" text is turned back into an index. For example, "5" gives index
        ' 4, whatever the current sort order is.
        Dim num As Integer = Val(ListView1.SelectedItems(0).Text) - 1

        showPictureThumbnail(num)
    End Sub

    ' サムネイルのクリックで選択中の写真を表示
    Private Sub picThumbs_Click(sender As Object, e As EventArgs)
        If ListView1.SelectedItems.Count = 0 Then
            Return
        End If
        Dim picForm As New frmPicture
        ' Passes a one-element array holding the selected picture's index, so frmPicture gets only
        ' that picture.
        picForm.ShowDialog(Me, pictureFileList, New Integer() {Val(ListView1.SelectedItems(0).Text) - 1}, 0, New Size(0, 0), 0)
        picForm.Dispose()
    End Sub

    ' サムネイル画像を表示
    Private Sub showPictureThumbnail(ByVal n As Integer)
        Dim bmp As Bitmap

        ' The thumbnail is cloned so that rotating it does not change the stored ThumbsBMP. The
        ' clone belongs to the picture box until the next selection replaces it.
        With pictureFileList(n)
            'Bitmapデータの取得
            bmp = .ThumbsBMP.Clone()

            'Bitmapの回転・反転
            Select Case (.rotation)
                Case 0
                    '変換しない
                    Exit Select
                Case 1
                    '時計回りに90度回転
                    bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                    Exit Select
                Case 2
                    '180度回転
                    bmp.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    Exit Select
                Case 3
                    '反時計回りに90度回転
                    bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
                    Exit Select
            End Select
        End With

        ' サイズ合わせ
        picThumbs.Width = bmp.Width
        picThumbs.Height = bmp.Height

        ' 以前に表示に使った画像があれば解放する
        If Not picThumbs.Image Is Nothing Then
            picThumbs.Image.Dispose()
        End If

        ' 表示
        picThumbs.Image = bmp
    End Sub
End Class
