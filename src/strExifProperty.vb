Option Strict On

Public Structure strExifProperty
    Dim time As Date                '撮影時間
    Dim MakerName As String         'カメラメーカー名
    Dim ModelName As String         'カメラモデル名
    Dim Size As Size                'サイズ
    Dim Orientation As Short         '方向
    ''' <summary>
    ''' False by default, so a structure never filled from a file reports no GPS data.
    ''' </summary>
    Dim GPSflag As Boolean          'GPS情報のなし、あり
    Dim LatLon As strLatLon         '緯度経度
    Dim Altitude As Single          '高度
    Dim Direction As Single         '方角
End Structure
