''' <summary>
''' マップ表示に関する画面の情報構造体
''' </summary>
Partial Public Structure Screen_info

    ''' <summary>
    ''' 0の時、地図は表示されていない
    ''' </summary>
    Public STDWsize As Single
    ''' <summary>
    ''' 表示したい範囲
    ''' </summary>
    Public ScrView As RectangleF
    ''' <summary>
    ''' 地図が保存されている範囲 Size
    ''' </summary>
    Public ScrRectangle As RectangleF
    ''' <summary>
    ''' 地図の範囲 50000等の縮尺を加味した範囲 地図座標 Size
    ''' </summary>
    Public MapRectangle As RectangleF
    ''' <summary>
    ''' 50000等の大体の縮尺を与える。　めやす 地図のディスプレイスケール
    ''' </summary>
    Public MapScreen_Scale As Rectangle

    ''' <summary>
    ''' 現在の縮尺候率
    ''' </summary>
    Public ScreenMG As Magnification '縮尺
    Public PrinterMG As Magnification

    ''' <summary>
    ''' フォームサイズ=ピクチャボックスサイズ
    ''' </summary>
    Public Screen_Margin As ScreenMargin
    ''' <summary>
    ''' フォームサイズ/プリンタで印刷可能なサイズ。
    ''' </summary>
    Public frmPrint_FormSize As Rectangle

    ''' <summary>
    ''' 図上表示指定 True 実尺表示  False
    ''' </summary>
    Public Accessory_Base_Set_Screen_Flag As Boolean

    ''' <summary>
    ''' Scale captured by init right after the first fit. While SampleBoxFlag is set,
    ''' Get_Length_On_Screen uses it in place of ScreenMG.Mul and GSMul.
    ''' </summary>
    Private FirstScreenMGMul As Single
    Private GSMul As Double '実寸倍率 GSCaliculated_Screen_Sizeの値。 PicBoxSize*GSMul=実寸サイズ

    Public SampleBoxFlag As Boolean


    ''' <summary>
    ''' 実長の表現からスクリーンの大きさにスケール変換する。
    ''' </summary>
    Default Public ReadOnly Property Get_Length_On_BaseMap(ByVal Pixcel As Integer) As Single
        Get
            Dim r As Single
            ' Reverses the non-sample branch of Get_Length_On_Screen, turning pixels back into a
            ' percentage of STDWsize. Example: STDWsize 1000, ScreenMG.Mul 0.5, GSMul 1 and Pixcel
            ' 10 give 10/1000*100/0.5 = 2.
            r = Pixcel / STDWsize * 100.0F / ScreenMG.Mul / GSMul
            Return r
        End Get
    End Property

    ''' <summary>
    ''' 指定されたパーセンテージのスクリーン上の長さを返す
    ''' </summary>
    ''' <param name="Percentage"></param>
    ''' <returns></returns>
    Public ReadOnly Property Get_Length_On_Screen(Percentage As Single) As Integer
        Get
            Dim Dig As Double

            If Not SampleBoxFlag Then
                ' The length is a percentage of STDWsize, scaled by the current zoom and GSMul.
                ' The Double is narrowed to Integer with rounding on return. Example: STDWsize
                ' 1000, Percentage 2, Mul 0.5 and GSMul 1 give 10 pixels.
                Dig = STDWsize * Percentage / 100 * ScreenMG.Mul * GSMul
            Else
                ' Sample box mode leaves out the current zoom and GSMul and uses the scale fixed
                ' at init, so the result does not follow later changes to ScreenMG.Mul.
                Dig = STDWsize * Percentage / 100 * FirstScreenMGMul
            End If

            Return Dig
        End Get
    End Property

    Public ReadOnly Property Get_Line_Width(Percentage As Single) As Integer
        Get
            ' DD is a constant 1, so only the Case 1 branch below is reached.
            Const DD As Integer = 1 '基準となる形 '1:Lebel5からLevel9のままの太さを反映 2:1からＬ9と同じ

            ' A zero percentage is not passed to the length conversion: with DD = 1 it becomes a
            ' 1-pixel width. Nonzero percentages are scaled like any other length and may still
            ' round to 0.
            If Percentage = 0 Then
                Select Case DD '最小レベル
                    Case 0
                        Return 0
                    Case 1
                        Return 1
                    Case Else 'DD=2　or 3
                        Percentage = (0.025 * (DD - 2) + 0.05)
                        Return Get_Length_On_Screen(Percentage)
                End Select
            Else
                Return Get_Length_On_Screen(Percentage)
            End If
        End Get
    End Property

    ''' <summary>
    ''' 座標Pixcelを指定倍率で小さくする。
    ''' </summary>
    ''' <param name="Pixcel"></param>
    ''' <returns></returns>
    Public ReadOnly Property Get_MapDataSize_from_ScreenPixcel(ByVal Pixcel As Integer) As Single
        Get
            Dim r As Single
            ' Divides by the zoom only. Unlike Get_Length_On_BaseMap, neither STDWsize nor GSMul
            ' takes part.
            r = Pixcel / ScreenMG.Mul
            Return r
        End Get
    End Property

    Public Function getSx(ByVal x As Single) As Integer
        Dim PrinterF As Boolean 'プリンタ印刷用

        PrinterF = False

        If Not PrinterF Then
            ' Shifts by the view's left edge, scales by the zoom and adds the centering offset
            ' from Set_PictureBox_and_CulculateMul, then rounds to Integer. Example: ScrView.Left
            ' 100, Mul 2, Xplus 10 and x 150 give 110.
            Return (x - ScrView.Left) * ScreenMG.Mul + ScreenMG.Xplus
        Else
            Return ((x - ScrView.Left) * ScreenMG.Mul + ScreenMG.Xplus) * PrinterMG.Mul + PrinterMG.Xplus
        End If
    End Function

    Public Function getSy(ByVal y As Single) As Integer
        Dim PrinterF As Boolean 'プリンタ印刷用

        PrinterF = False

        If Not PrinterF Then
            ' Same mapping as getSx on the Y axis. Y is not flipped, so a larger map Y is drawn
            ' lower in the picture box.
            Return (y - ScrView.Top) * ScreenMG.Mul + ScreenMG.YPlus
        Else
            Return ((y - ScrView.Top) * ScreenMG.Mul + ScreenMG.YPlus) * PrinterMG.Mul + PrinterMG.YPlus
        End If

    End Function

    Public Function getSxSy(ByVal Point As PointF, ByRef MapdataMap As clsMapData.strMap_data) As Point
        ' Converts the point through spatial.Get_Converted_XY with the given map data first, then
        ' maps the result to the screen.
        Return getSxSy(spatial.Get_Converted_XY(Point, MapdataMap))
    End Function


    Public Function getSxSy(ByVal Point As PointF) As Point
        Dim P1 As New Point
        P1.X = getSx(Point.X)
        P1.Y = getSy(Point.Y)
        Return P1
    End Function


    Public Function getSxSy(ByVal n As Integer, ByRef XY() As PointF, ByVal ReverseGetF As Boolean) As Point()
        Dim i As Integer
        Dim sta As Integer
        Dim dif As Integer
        Dim j As Integer
        Dim Points() As Point

        ' Converts n points to screen points, taken in reverse when ReverseGetF is True. Any point
        ' whose pixel equals the one kept just before it is dropped. n must be at least 1 and XY
        ' must hold n points.
        ReDim Points(n - 1)

        If ReverseGetF = False Then
            sta = 0 : dif = 1
        Else
            sta = n - 1 : dif = -1
        End If
        ' The first point is always kept, and j counts the points kept so far.
        Points(0) = getSxSy(XY(sta))
        sta = sta + dif
        j = 1
        For i = 1 To n - 1
            Dim P1 As Point = getSxSy(XY(sta))

            If P1.Equals(Points(j - 1)) = False Then
                Points(j) = P1
                j = j + 1
            End If
            sta = sta + dif
        Next

        ' When every point falls on one pixel, that point is doubled, so callers always get at
        ' least two points. Example: three points all mapping to (5,5) return {(5,5),(5,5)}.
        If j = 1 Then
            j = j + 1
            ReDim Preserve Points(1)
            Points(1) = Points(0)
        End If
        ' Trims the array to the j points kept.
        ReDim Preserve Points(j - 1)

        Return Points

    End Function

    Public Function getSRX(ByVal x As Single) As Single
        Dim P1 As Single
        Dim PrinterF As Boolean 'プリンタ印刷用

        PrinterF = False

        If PrinterF = False Then
            ' Reverses getSx and keeps fractions, since the result is Single. Example: with
            ' ScrView.Left 100, Mul 2 and Xplus 10, x 110 gives (110-10)/2+100 = 150.
            P1 = ((x - ScreenMG.Xplus) / ScreenMG.Mul + ScrView.Left)
        Else
            P1 = ((x - PrinterMG.Xplus) / ScreenMG.Mul / PrinterMG.Mul - ScreenMG.Xplus / ScreenMG.Mul) + ScrView.Left
        End If

        Return P1
    End Function

    Public Function getSRY(ByVal Y As Single) As Single
        Dim P1 As Single
        Dim PrinterF As Boolean 'プリンタ印刷用

        PrinterF = False

        If Not PrinterF Then
            P1 = ((Y - ScreenMG.YPlus) / ScreenMG.Mul + ScrView.Top)
        Else
            P1 = ((Y - PrinterMG.YPlus) / ScreenMG.Mul / PrinterMG.Mul - ScreenMG.YPlus / ScreenMG.Mul) + ScrView.Top
        End If

        Return P1
    End Function

    Public Function getSRXY(ByVal P As Point) As PointF
        Return New PointF(getSRX(P.X), getSRY(P.Y))
    End Function

    ''' <summary>
    ''' ピクチャーボックスのマージンを設定する。
    ''' 最外端 倍率は現状のまま。　中心等形は全景になる。
    ''' </summary>
    Public Sub init(ByRef picturebox As PictureBox, picBoxMargin As ScreenMargin, MapAllAreaRect As RectangleF, AccessoryBaseSetScreenFlag As Boolean)

        ' Margins and ScrView must be set before the fit below, which reads both, and the view
        ' starts as the whole map. Being a structure, only this instance is changed.
        Me.Screen_Margin = picBoxMargin
        Me.MapRectangle = MapAllAreaRect
        ScrView = MapAllAreaRect

        Set_PictureBox_and_CulculateMul(picturebox)

        ' Recorded for the sample box branch of Get_Length_On_Screen.
        FirstScreenMGMul = ScreenMG.Mul

        Accessory_Base_Set_Screen_Flag = AccessoryBaseSetScreenFlag

        ' STDWsize is the geometric mean of the map's width and height, so a 4000 by 1000 map
        ' gives 2000. It must be set before Get_Screen_BaseMul, which divides by it.
        STDWsize = Math.Sqrt((MapRectangle.Right - MapRectangle.Left) * (MapRectangle.Bottom - MapRectangle.Top))
        Get_Screen_BaseMul()

        SampleBoxFlag = False

    End Sub

    ''' <summary>
    ''' 表示範囲ScrViewがマージンを除いたピクチャボックスに収まるよう中央に合わせて倍率を決める
    ''' </summary>
    Public Sub Set_PictureBox_and_CulculateMul(ByRef picturebox As PictureBox)
        Dim W As Single = picturebox.Width - Screen_Margin.Left - Screen_Margin.Right
        Dim H As Single = picturebox.Height - Screen_Margin.Top - Screen_Margin.Bottom
        ' The smaller ratio makes the whole view fit the inner area, and the leftover on the other
        ' axis is split equally into Xplus or YPlus. Example: a 500x300 box with margins of 10
        ' leaves 480x280, and a 1000x400 view gives Mul 0.48, Xplus 10 and YPlus 10+(280-192)/2 =
        ' 54.
        ScreenMG.Mul = Math.Min(W / ScrView.Width, H / ScrView.Height)
        ScreenMG.Xplus = Screen_Margin.Left + (W - ScrView.Width * ScreenMG.Mul) / 2
        ScreenMG.YPlus = Screen_Margin.Top + (H - ScrView.Height * ScreenMG.Mul) / 2
        MapScreen_Scale = New Rectangle(0, 0, picturebox.Width, picturebox.Height)
    End Sub

    ''' <summary>
    ''' ディスプレイ上の合計座標長と地図データ上の座標長の比
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Get_Screen_BaseMul()
        Dim STDsc As Single 'ディスプレイの大きさ.

        '距離が必要なだけの場合

        If Accessory_Base_Set_Screen_Flag = True Then
            ' Geometric mean of the current view's size, the same measure as STDWsize. When called
            ' from init, ScrView equals MapRectangle, so this branch also yields GSMul 1.
            STDsc = Math.Sqrt((Me.ScrView.Right - Me.ScrView.Left) * (ScrView.Bottom - ScrView.Top)) '地図表示全体のデータ上の面積

            GSMul = STDsc / STDWsize '長さのスクリーン上の比率。 スクリーンの描く面積÷実寸スクリーン面積

        Else '全て任意。 Scale以外
            GSMul = 1.0
        End If

    End Sub

End Structure 'Structure Screen_info
