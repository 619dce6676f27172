Imports System.IO
Imports System.Drawing.Imaging

''' <summary>
''' 背景のタイル地図の取得と描画
''' </summary>
Public Class clsTileMapService
    Private Const TileSize As Integer = 256
    ''' <summary>
    ''' FolderName is the subfolder of CacheFolder that holds that map's tiles; PrintTMS draws
    ''' nothing below MinZoom and uses MaxZoom tiles above it.
    ''' </summary>
    Private TileMapList() As strTileMapData_Info = {
        New strTileMapData_Info With {.Name = "国土地理院：地理院地図（標準地図）", .URL = "https://cyberjapandata.gsi.go.jp/xyz/std/{z}/{x}/{y}.png", .MinZoom = 2, .MaxZoom = 18, .FolderName = "std"},
        New strTileMapData_Info With {.Name = "国土地理院：電子国土基本図（オルソ画像）", .URL = "https://cyberjapandata.gsi.go.jp/xyz/seamlessphoto/{z}/{x}/{y}.jpg", .MinZoom = 2, .MaxZoom = 18, .FolderName = "seamlessphoto"},
        New strTileMapData_Info With {.Name = "国土地理院：国土画像情報（第一期：1974～1978年撮影）", .URL = "https://cyberjapandata.gsi.go.jp/xyz/gazo1/{z}/{x}/{y}.jpg", .MinZoom = 10, .MaxZoom = 17, .FolderName = "gazo1"},
        New strTileMapData_Info With {.Name = "オープンストリートマップ", .URL = "https://tile.openstreetmap.org/{z}/{x}/{y}.png", .MinZoom = 0, .MaxZoom = 19, .FolderName = "osm"}}

    ''' <summary>
    ''' キャッシュフォルダ
    ''' </summary>
    Public Shared CacheFolder As String = Path.Combine(Path.GetTempPath(), "picMap")

    Public Function getTileMap_by_Name(ByVal Name As String) As strTileMapData_Info
        ' Exact match on the display name; with no match, Array.Find returns a default structure
        ' whose fields are Nothing and 0.
        Return Array.Find(TileMapList, Function(t) t.Name = Name)
    End Function

    ''' <summary>
    ''' 表示範囲のタイルを描画する。縮小しすぎで描けない時はFalse
    ''' </summary>
    Public Function PrintTMS(ByVal g As Graphics, ByVal DataSet As strTileMapData_Info, ByVal AlphaValue As Integer, ByVal MapData As clsMapData, ByRef ScrData As Screen_info) As Boolean
        '画面の1度(経度)あたりのピクセルからズームレベルを決める
        Dim z As Integer = Math.Round(Math.Log(ScrData.ScreenMG.Mul * 360 / TileSize, 2))
        ' Example: at 1000 pixels per degree, log2(1000 × 360 / 256) ≈ 10.46 gives z = 10, so a
        ' map with MinZoom 10 draws; at 500 pixels per degree z = 9, and the method returns False
        ' before fetching anything.
        If z < DataSet.MinZoom Then Return False
        If z > DataSet.MaxZoom Then z = DataSet.MaxZoom
        Dim n As Integer = 2 ^ z

        ' The screen corners go back to longitude and latitude through the map's own projection,
        ' so the tile range matches the visible area.
        Dim NW As PointF = spatial.Get_Reverse_XY(ScrData.getSRXY(New Point(0, 0)), MapData.Map)
        Dim SE As PointF = spatial.Get_Reverse_XY(ScrData.getSRXY(New Point(ScrData.MapScreen_Scale.Width, ScrData.MapScreen_Scale.Height)), MapData.Map)
        ' Tile rows grow southward, so the northwest corner gives the lowest indices; clamping to
        ' 0..n − 1 handles views that run past the edge of the world.
        Dim x1 As Integer = Math.Max(0, getTileX(NW.X, n))
        Dim x2 As Integer = Math.Min(n - 1, getTileX(SE.X, n))
        Dim y1 As Integer = Math.Max(0, getTileY(NW.Y, n))
        Dim y2 As Integer = Math.Min(n - 1, getTileY(SE.Y, n))

        Dim attr As New ImageAttributes
        ' The default matrix is identity, so only alpha is scaled: an AlphaValue of 60 draws the
        ' tiles at 0.6 opacity.
        attr.SetColorMatrix(New ColorMatrix With {.Matrix33 = AlphaValue / 100})
        For x As Integer = x1 To x2
            For y As Integer = y1 To y2
                Dim img As Image = getTileImage(DataSet, z, x, y)
                If img IsNot Nothing Then
                    '左上と右下の角をマーカーと同じ変換で画面に置く
                    Dim p1 As Point = ScrData.getSxSy(getTileLatLon(x, y, n), MapData.Map)
                    ' The corner of the next tile is this tile's southeast corner, so neighbouring
                    ' tiles share their edges.
                    Dim p2 As Point = ScrData.getSxSy(getTileLatLon(x + 1, y + 1, n), MapData.Map)
                    g.DrawImage(img, New Rectangle(p1.X, p1.Y, p2.X - p1.X, p2.Y - p1.Y), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attr)
                    ' getTileImage returns a new image on each call, even when it reads from the
                    ' cache.
                    img.Dispose()
                End If
            Next
        Next
        attr.Dispose()
        Return True
    End Function

    Private Function getTileX(ByVal Lon As Single, ByVal n As Integer) As Integer
        ' Example: longitude 139.767 at z = 10 gives 319.767 / 360 × 1024 ≈ 909.6, which is column
        ' 909.
        Return Math.Floor((Lon + 180) / 360 * n)
    End Function

    Private Function getTileY(ByVal Lat As Single, ByVal n As Integer) As Integer
        Dim r As Double = Lat * Math.PI / 180
        Return Math.Floor((1 - Math.Log(Math.Tan(r) + 1 / Math.Cos(r)) / Math.PI) / 2 * n)
    End Function

    ''' <summary>
    ''' タイルの左上の緯度経度(X:経度 Y:緯度)
    ''' </summary>
    Private Function getTileLatLon(ByVal x As Integer, ByVal y As Integer, ByVal n As Integer) As PointF
        ' Inverse of getTileX and getTileY for a tile's northwest corner; x = n gives longitude
        ' 180, which lets x + 1 reach the east edge of the last tile.
        Return New PointF(x / n * 360 - 180, Math.Atan(Math.Sinh(Math.PI * (1 - 2 * y / n))) * 180 / Math.PI)
    End Function

    ''' <summary>
    ''' タイル画像をキャッシュから読む。なければダウンロードしてキャッシュに保存。取得できない時はNothing
    ''' </summary>
    Private Function getTileImage(ByVal DataSet As strTileMapData_Info, ByVal z As Integer, ByVal x As Integer, ByVal y As Integer) As Image
        Dim url As String = DataSet.URL.Replace("{z}", z).Replace("{x}", x).Replace("{y}", y)
        ' The path is built from CacheFolder, FolderName, z and x, then y with the URL's
        ' extension.
        Dim fileName As String = Path.Combine(CacheFolder, DataSet.FolderName, z.ToString, x.ToString, y & Path.GetExtension(url))
        Try
            Dim data() As Byte
            Dim cached As Boolean = File.Exists(fileName)
            If cached Then
                data = File.ReadAllBytes(fileName)
            Else
                'サーバーの指定(PICMAP_TILE_SERVER)があればスキームとホストを置き換える
                Dim server As String = Environment.GetEnvironmentVariable("PICMAP_TILE_SERVER")
                ' The URL's path and query are kept and appended to the server value after its
                ' trailing slash is removed.
                If server <> "" Then url = server.TrimEnd("/"c) & New Uri(url).PathAndQuery
                Using wc As New Net.WebClient
                    data = wc.DownloadData(url)
                End Using
            End If
            ' Decoding comes before caching, so bytes that are not an image are never stored.
            Dim img As Image = Image.FromStream(New MemoryStream(data))
            If Not cached Then
                Directory.CreateDirectory(Path.GetDirectoryName(fileName))
                File.WriteAllBytes(fileName, data)
            End If
            Return img
        Catch ex As Exception
            ' A failed read, a failed download such as an HTTP 404, or a failed decode gives
            ' Nothing, and PrintTMS leaves that tile undrawn.
            Return Nothing
        End Try
    End Function
End Class
