''' <summary>
''' タイル地図1種類の情報
''' </summary>
Public Structure strTileMapData_Info
    Dim Name As String              '地図名
    Dim URL As String               'タイルのURL {z}/{x}/{y}
    Dim MinZoom As Integer          '最小ズームレベル
    Dim MaxZoom As Integer          '最大ズームレベル
    Dim FolderName As String        'キャッシュフォルダ名
End Structure
