''' <summary>
''' 位置情報を収めた四角の座標
''' </summary>
Public Structure strLatLonBox
    ''' <summary>
    ''' 枠の左上座標
    ''' </summary>
    Dim NorthWest As strLatLon
    ''' <summary>
    ''' 枠の右下座標
    ''' </summary>
    Dim SouthEast As strLatLon

    ''' <summary>
    ''' RectangleFの座標データに変換
    ''' </summary>
    Function toRectangleF() As RectangleF
        ' Longitude becomes X and latitude becomes Y, and the south latitude is passed as top, so
        ' the height is north minus south; NorthWest (lat 10, lon 20) and SouthEast (lat 5, lon
        ' 30) give X 20, Y 5, Width 10, Height 5.
        Return RectangleF.FromLTRB(NorthWest.Longitude, SouthEast.Latitude, SouthEast.Longitude, NorthWest.Latitude)
    End Function
End Structure

''' <summary>
''' 緯度経度情報
''' </summary>
Public Structure strLatLon
    ''' <summary>
    ''' 地上での位置を表す緯度（Latitude）を示す値を、赤道からと図上の距離と仮定して、緯度数[deg]の値を入れ込む
    ''' </summary>
    Dim Latitude As Single
    ''' <summary>
    ''' 地上での位置を表す経度（Longitude)を示す値を、子午線を基準とした時の東西の距離に見立てて、経度数[deg]の値を入れ込む
    ''' </summary>
    Dim Longitude As Single

    Sub New(ByVal _latitude As Single, ByVal _Longitude As Single)
        Latitude = _latitude
        Longitude = _Longitude
    End Sub

    ''' <summary>
    ''' 度分秒によるLatLon情報から生成する
    ''' </summary>
    Sub New(ByVal LatLonDMS As strLatLonDegreeMinuteSecond)
        fromDegreeMinuteSecond(LatLonDMS)
    End Sub

    ''' <summary>
    ''' PointFから値読み込み
    ''' </summary>
    Sub New(ByVal Point As PointF)
        ' X maps to longitude and Y to latitude, the reverse of the two-value constructor's
        ' argument order; toPointF maps them back the same way.
        Latitude = Point.Y
        Longitude = Point.X
    End Sub

    ''' <summary>
    ''' 各度分秒から緯度経度に変換
    ''' </summary>
    Sub fromDegreeMinuteSecond(ByVal LatLonDMS As strLatLonDegreeMinuteSecond)
        ' Decimal degrees are degree plus minutes/60 plus seconds/3600, stored as Single; 35 deg
        ' 30 min 36 sec gives 35.51.
        Latitude = LatLonDMS.LatitudeDMS.Degree + LatLonDMS.LatitudeDMS.Minute / 60.0R + LatLonDMS.LatitudeDMS.Second / 3600.0F
        Longitude = LatLonDMS.LongitudeDMS.Degree + LatLonDMS.LongitudeDMS.Minute / 60.0R + LatLonDMS.LongitudeDMS.Second / 3600.0F
    End Sub

    ''' <summary>
    ''' 度分秒からなる緯度経度情報に置き換えて返す
    ''' </summary>
    Function toDegreeMinuteSecond() As strLatLonDegreeMinuteSecond
        Dim ans As strLatLonDegreeMinuteSecond
        ans.LatitudeDMS = toDegreeMinuteSecond_sub(Latitude)
        ans.LongitudeDMS = toDegreeMinuteSecond_sub(Longitude)
        Return ans
    End Function

    Private Function toDegreeMinuteSecond_sub(ByVal V As Single) As strDegreeMinuteSeconde
        Dim Out As New strDegreeMinuteSeconde
        ' Int rounds down, so 35.51 gives Degree 35, then 30.6 minutes gives Minute 30 and a
        ' remainder of about 36 seconds; a negative input such as -1.5 gives Degree -2 and Minute
        ' 30. CDec does each subtraction in Decimal before the result returns to Single.
        Out.Degree = Int(V)
        Dim W As Single = Convert.ToSingle((CDec(V) - Out.Degree) * 60)
        Out.Minute = Int(W)
        Out.Second = Convert.ToSingle((CDec(W) - Out.Minute) * 60)
        Return Out
    End Function

    ''' <summary>
    ''' PointFに情報を移し替える
    ''' </summary>
    Function toPointF() As PointF
        Dim out As PointF
        out.X = Longitude
        out.Y = Latitude
        Return out
    End Function
End Structure
