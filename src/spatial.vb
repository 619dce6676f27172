''' <summary>
''' 座標・距離の計算
''' </summary>
Public Class spatial
    ''' <summary>
    ''' 地球の半径[km]
    ''' </summary>
    Private Const EarthRadius As Double = 6378.137

    ''' <summary>
    ''' 2点間の距離(ピクセル)
    ''' </summary>
    Public Shared Function Distance(ByVal P1 As Point, ByVal P2 As Point) As Single
        Return Math.Sqrt((P1.X - P2.X) ^ 2 + (P1.Y - P2.Y) ^ 2)
    End Function

    ''' <summary>
    ''' 画面上で時計回りに回転(0:上=北、90:右=東)
    ''' </summary>
    Public Shared Function Trans2D(ByVal P As Point, ByVal Kakudo As Single) As Point
        Dim r As Double = Kakudo * Math.PI / 180
        ' Screen Y points down, so this standard rotation turns clockwise: (0, −100) at 90 becomes
        ' (100, 0), with the results rounded to whole pixels.
        Return New Point(P.X * Math.Cos(r) - P.Y * Math.Sin(r), P.X * Math.Sin(r) + P.Y * Math.Cos(r))
    End Function

    ''' <summary>
    ''' 緯度経度(X:経度 Y:緯度)を地図座標に変換する。Yは南向き
    ''' </summary>
    Public Shared Function Get_Converted_XY(ByVal LatLonP As PointF, ByRef Map As clsMapData.strMap_data) As PointF
        If Map.Zahyo.Projection = enmProjection_Info.prjMercator Then
            ' y = −ln(tan(45° + φ/2)) expressed in degrees and negated so that north is up; 60°N
            ' gives about −75.46.
            Return New PointF(LatLonP.X, -Math.Log(Math.Tan(Math.PI / 4 + LatLonP.Y * Math.PI / 360)) * 180 / Math.PI)
        Else
            Return New PointF(LatLonP.X, -LatLonP.Y)
        End If
    End Function

    ''' <summary>
    ''' 地図座標を緯度経度(X:経度 Y:緯度)に戻す
    ''' </summary>
    Public Shared Function Get_Reverse_XY(ByVal XY As PointF, ByRef Map As clsMapData.strMap_data) As PointF
        If Map.Zahyo.Projection = enmProjection_Info.prjMercator Then
            ' Undoes the Mercator branch of Get_Converted_XY: φ = atan(sinh(−y)), with y in
            ' radians.
            Return New PointF(XY.X, Math.Atan(Math.Sinh(-XY.Y * Math.PI / 180)) * 180 / Math.PI)
        Else
            Return New PointF(XY.X, -XY.Y)
        End If
    End Function

    ''' <summary>
    ''' 点を含むように外接四角形を広げる
    ''' </summary>
    Public Shared Function Get_Circumscribed_Rectangle(ByVal P As PointF, ByVal Rect As RectangleF) As RectangleF
        ' Each edge takes whichever of the point and the rectangle lies farther out.
        Return RectangleF.FromLTRB(Math.Min(P.X, Rect.Left), Math.Min(P.Y, Rect.Top), Math.Max(P.X, Rect.Right), Math.Max(P.Y, Rect.Bottom))
    End Function

    ''' <summary>
    ''' 地図座標の2点間の地球上の距離[km]
    ''' </summary>
    Public Shared Function Distance_Ido_Kedo(ByVal P1 As PointF, ByVal P2 As PointF, ByRef Map As clsMapData.strMap_data) As Single
        Dim L1 As PointF = Get_Reverse_XY(P1, Map)
        Dim L2 As PointF = Get_Reverse_XY(P2, Map)
        Dim rad As Double = Math.PI / 180
        ' Spherical law of cosines applied to positions recovered from map coordinates; Tokyo to
        ' Osaka gives about 403 km.
        Dim c As Double = Math.Sin(L1.Y * rad) * Math.Sin(L2.Y * rad) + Math.Cos(L1.Y * rad) * Math.Cos(L2.Y * rad) * Math.Cos((L2.X - L1.X) * rad)
        ' Rounding can push c just above 1 for equal or very close points, where Acos would return
        ' NaN.
        Return EarthRadius * Math.Acos(Math.Min(1, c))
    End Function
End Class
