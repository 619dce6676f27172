' Supplies preset drawing styles that all come from one reset routine. Line returns a line style
' with every option at its default. Each named preset calls Line, or another preset, and then
' overrides only the fields that give its look, such as dash lengths, width, parallel-line
' interval or cross-line marks. Tile and BlancTile do the same for fill styles, and Tile reuses
' the default line and its first cross-line mark. Arrow gives default arrow settings. The two
' shared fields hold the default latitude/longitude print pattern and the font name written into
' every default mark.
Partial Public Class clsBase
    Public Shared Ido_Kedo_Print_Pattern As enmLatLonPrintPattern = enmLatLonPrintPattern.DegreeMinuteSecond
    ''' <summary>
    ''' Line copies this into the font of each cross-line mark it creates, so changing it affects
    ''' the marks of every preset built after the change.
    ''' </summary>
    Public Shared SetFont As String = "ＭＳ　ゴシック"

    ''' <summary>
    ''' オプションの項目を全て初期化します
    ''' </summary>
    Public Shared Function Line() As Line_Property
        ' Fields are set directly on the function's implicit return variable, which the final
        ' Return hands back. The edge, join and miter values set here stay in every preset unless
        ' it overrides them, as DotLine, RailLine and UndergroundRailLine do with a flat edge.
        Line.Edge_Connect_Pattern.Edge_Pattern = enmEdge_Pattern.Round
        Line.Edge_Connect_Pattern.Join_Pattern = enmJoinPattern.Round
        Line.Edge_Connect_Pattern.MiterLimitValue = 10
        ' Both flags start off. The cross-line parts and parallel-line values filled in below
        ' still stay in the result, for a preset such as RailLine that switches its flag on.
        Line.CrossLine.XLine_f = False
        Line.ParallelLine.P_Line_f = False
        Line.BasicLine.pattern = enmLinePattern.Solid
        Line.BasicLine.SolidLine.Color.setColor(Color.Black)
        Line.BasicLine.SolidLine.Width = 0
        Dim OptLine As OptionalLine_Data_info
        ' OptLine is fully reassigned on each pass and stored in all six centre-line slots, 0 to
        ' 5, so every part begins black, 0.5 long, unused, printed and zero width.
        For i As Integer = 0 To 5
            OptLine.Color.setColor(Color.Black)
            OptLine.Length = 0.5
            OptLine.Use_F = False
            OptLine.Print_f = True
            OptLine.Width = 0
            Line.BasicLine.Set_CenterLineParts(i, OptLine)
        Next
        ' Slots 0 and 1 are then enabled with slot 1 unprinted, which gives a printed/unprinted
        ' pair of 0.5 each. The broken-line presets resize this pair and enable further slots.
        Line.BasicLine.CenterLineParts0.Use_F = True
        Line.BasicLine.CenterLineParts1.Use_F = True
        Line.BasicLine.CenterLineParts1.Print_f = False

        Dim OptXLine As Optional_X_Line_Data_info
        ' The six cross-line slots get identical defaults: a black line mark of length 1 at
        ' interval 1, with tile mark shape 0, picture number -1 and an empty word in the shared
        ' SetFont font.
        For i As Integer = 0 To 5
            OptXLine.Color.setColor(Color.Black)
            OptXLine.Use_F = False
            OptXLine.pattern = enmLineCrossPattern.Line
            OptXLine.Length = 1
            OptXLine.Width = 0
            OptXLine.Interval = 1
            OptXLine.TileMark.PrintMark = enmMarkPrintType.Mark
            OptXLine.TileMark.ShapeNumber = 0
            OptXLine.TileMark.PictureNumber = -1
            OptXLine.TileMark.Kakudo = 0
            OptXLine.TileMark.WordFontName = SetFont

            OptXLine.TileMark.wordmark = ""
            OptXLine.TileMark.Mark_Line_Color.setColor(Color.Black)
            Line.CrossLine.Set_CrossLineParts(i, OptXLine)
        Next
        ' Only slot 0 is enabled, and slot 0 is the one RailLine, CircleLine and SideLine adjust.
        Line.CrossLine.XLineParts0.Use_F = True

        ' This is taken from the basic line only after the loop above has filled its parts. The
        ' presets that later change BasicLine never reassign this field.
        Line.ParallelLine.P_CenterLine = Line.BasicLine
        Line.ParallelLine.InnerColor_f = True
        Line.ParallelLine.InnerColor.setColor(Color.White)
        ' Default gap of 0.4 between parallel lines. The double and triple presets change only
        ' this interval and the solid width.
        Line.ParallelLine.Interval = 0.4
        Line.ParallelLine.Center_Line_f = False
        Line.ParallelLine.CenterLine_ParaLine_f = True

        Return Line
    End Function
    ''' <summary>
    ''' 空白を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function BlancLine() As Line_Property
        ' Starts from the full default style and hides only the basic line, so the cross and
        ' parallel settings keep their defaults.
        Dim Line As Line_Property = clsBase.Line
        Line.BasicLine.pattern = enmLinePattern.InVisible
        Return Line
    End Function
    ''' <summary>
    ''' 破線を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function BrokenLine() As Line_Property
        Dim Line As Line_Property = clsBase.Line
        ' Gives a 2-unit printed dash and a 0.8-unit unprinted gap, repeating from slot 0. The
        ' Use_F and Print_f assignments restate the defaults from Line.
        Line.BasicLine.pattern = enmLinePattern.BROKEN
        Line.BasicLine.CenterLineParts0.Length = 2
        Line.BasicLine.CenterLineParts0.Use_F = True
        Line.BasicLine.CenterLineParts1.Length = 0.8
        Line.BasicLine.CenterLineParts1.Use_F = True
        Line.BasicLine.CenterLineParts1.Print_f = False
        Return Line
    End Function
    ''' <summary>
    ''' 点線を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function DotLine() As Line_Property
        Dim Line As Line_Property = clsBase.Line
        Line.BasicLine.pattern = enmLinePattern.BROKEN
        ' Equal 0.3 dash and gap, with the edge pattern switched to flat.
        Line.BasicLine.CenterLineParts0.Length = 0.3
        Line.BasicLine.CenterLineParts0.Use_F = True
        Line.BasicLine.CenterLineParts1.Length = 0.3
        Line.BasicLine.CenterLineParts1.Use_F = True
        Line.BasicLine.CenterLineParts1.Print_f = False
        Line.Edge_Connect_Pattern.Edge_Pattern = enmEdge_Pattern.Flat
        Return Line
    End Function
    ''' <summary>
    ''' 一点鎖線を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function Chain1Line() As Line_Property
        Dim Line As Line_Property = clsBase.Line
        Line.BasicLine.pattern = enmLinePattern.BROKEN
        ' Makes a four-slot cycle: 1.5 printed, 0.5 gap, 0.5 printed and 0.5 gap. Slot 2 prints
        ' because it keeps the Print_f True set by Line.
        Line.BasicLine.CenterLineParts0.Length = 1.5
        Line.BasicLine.CenterLineParts0.Use_F = True
        Line.BasicLine.CenterLineParts1.Length = 0.5
        Line.BasicLine.CenterLineParts1.Use_F = True
        Line.BasicLine.CenterLineParts1.Print_f = False

        Line.BasicLine.CenterLineParts2.Length = 0.5
        Line.BasicLine.CenterLineParts2.Use_F = True
        Line.BasicLine.CenterLineParts3.Length = 0.5
        Line.BasicLine.CenterLineParts3.Use_F = True
        Line.BasicLine.CenterLineParts3.Print_f = False
        Return Line
    End Function
    ''' <summary>
    ''' 二点鎖線を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function Chain2Line() As Line_Property
        Dim Line As Line_Property = clsBase.Line
        Line.BasicLine.pattern = enmLinePattern.BROKEN
        ' Slots 0 to 3 match Chain1Line, and slots 4 and 5 add another 0.5 printed and 0.5 gap.
        ' The cycle becomes 1.5, 0.5, 0.5, 0.5, 0.5, 0.5, with slots 0, 2 and 4 printed.
        Line.BasicLine.CenterLineParts0.Length = 1.5
        Line.BasicLine.CenterLineParts0.Use_F = True
        Line.BasicLine.CenterLineParts1.Length = 0.5
        Line.BasicLine.CenterLineParts1.Use_F = True
        Line.BasicLine.CenterLineParts1.Print_f = False

        Line.BasicLine.CenterLineParts2.Length = 0.5
        Line.BasicLine.CenterLineParts2.Use_F = True
        Line.BasicLine.CenterLineParts3.Length = 0.5
        Line.BasicLine.CenterLineParts3.Use_F = True
        Line.BasicLine.CenterLineParts3.Print_f = False

        Line.BasicLine.CenterLineParts4.Length = 0.5
        Line.BasicLine.CenterLineParts4.Use_F = True
        Line.BasicLine.CenterLineParts5.Length = 0.5
        Line.BasicLine.CenterLineParts5.Use_F = True
        Line.BasicLine.CenterLineParts5.Print_f = False
        Return Line
    End Function
    ''' <summary>
    ''' 太線を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function BoldLine() As Line_Property
        Dim Line As Line_Property = clsBase.Line
        ' Only the solid width changes, from the default 0 to 0.3; BoldExLine uses 0.5 instead.
        Line.BasicLine.SolidLine.Width = 0.3
        Return Line
    End Function
    ''' <summary>
    ''' 極太線を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function BoldExLine() As Line_Property
        Dim Line As Line_Property = clsBase.Line
        Line.BasicLine.SolidLine.Width = 0.5
        Return Line
    End Function
    ''' <summary>
    ''' 二重線を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function DoubleLine() As Line_Property
        Dim Line As Line_Property = clsBase.Line
        ' Changes only the parallel interval, to 0.8, and the solid width, to 0.1.
        Line.ParallelLine.Interval = 0.8
        Line.BasicLine.SolidLine.Width = 0.1
        Return Line
    End Function
    ''' <summary>
    ''' 広い二重線を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function DoubleWideLine() As Line_Property
        ' Built on DoubleLine, so the result differs from it only in the interval, 0.5 instead of
        ' 0.8. The width assignment repeats DoubleLine's 0.1.
        Dim Line As Line_Property = DoubleLine()
        Line.ParallelLine.Interval = 0.5
        Line.BasicLine.SolidLine.Width = 0.1
        Return Line
    End Function
    ''' <summary>
    ''' かなり広い二重線を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function DoubleWideExLine() As Line_Property
        ' Built on DoubleWideLine, with only the interval changed again, to 0.9.
        Dim Line As Line_Property = DoubleWideLine()
        Line.ParallelLine.Interval = 0.9
        Line.BasicLine.SolidLine.Width = 0.1
        Return Line
    End Function
    ''' <summary>
    ''' 三重線を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function TripleLine() As Line_Property
        Dim Line As Line_Property = clsBase.Line
        Line.ParallelLine.Interval = 0.6
        Line.BasicLine.SolidLine.Width = 0.1
        Return Line
    End Function
    ''' <summary>
    ''' 広い三重線を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function TripleWideLine() As Line_Property
        ' Built on TripleLine, with the interval raised from 0.6 to 1.
        Dim Line As Line_Property = TripleLine()
        Line.ParallelLine.Interval = 1
        Line.BasicLine.SolidLine.Width = 0.1
        Return Line
    End Function
    ''' <summary>
    ''' 軌道を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function RailLine() As Line_Property
        Dim Line As Line_Property = clsBase.Line
        ' Turns on cross lines through slot 0: a zero-width line mark 0.5 long every 1 unit, over
        ' a 0.1-wide solid base line with flat ends. The interval, width and pattern values repeat
        ' the defaults from Line.
        Line.CrossLine.XLine_f = True
        Line.CrossLine.XLineParts0.Interval = 1
        Line.CrossLine.XLineParts0.Use_F = True
        Line.CrossLine.XLineParts0.Width = 0
        Line.CrossLine.XLineParts0.Length = 0.5
        Line.CrossLine.XLineParts0.pattern = enmLineCrossPattern.Line
        Line.BasicLine.SolidLine.Width = 0.1
        Line.Edge_Connect_Pattern.Edge_Pattern = enmEdge_Pattern.Flat
        Return Line
    End Function
    ''' <summary>
    ''' 鉄道の地下の部分を表す線形の設定を返します．
    ''' </summary>
    ''' <returns>線形属性</returns>
    Public Shared Function UndergroundRailLine() As Line_Property
        Dim Line As Line_Property = clsBase.Line
        ' A broken pattern of 0.7 printed and 1 unprinted, with both parts 0.3 wide and flat ends.
        Line.BasicLine.pattern = enmLinePattern.BROKEN
        Line.BasicLine.CenterLineParts0.Use_F = True
        Line.BasicLine.CenterLineParts0.Print_f = True
        Line.BasicLine.CenterLineParts0.Length = 0.7
        Line.BasicLine.CenterLineParts0.Width = 0.3
        Line.BasicLine.CenterLineParts1.Use_F = True
        Line.BasicLine.CenterLineParts1.Print_f = False
        Line.BasicLine.CenterLineParts1.Length = 1
        Line.BasicLine.CenterLineParts1.Width = 0.3
        Line.Edge_Connect_Pattern.Edge_Pattern = enmEdge_Pattern.Flat
        Return Line
    End Function
    ''' <summary>
    ''' 合成デバッグ時のみ用
    ''' </summary>
    Public Shared Function CircleLine() As Line_Property
        ' Same cross-line setup as RailLine, but with circle marks 0.6 long, and it keeps the
        ' default round edge and zero base width.
        Dim Line As Line_Property = clsBase.Line
        Line.CrossLine.XLine_f = True
        Line.CrossLine.XLineParts0.Interval = 1
        Line.CrossLine.XLineParts0.Use_F = True
        Line.CrossLine.XLineParts0.Width = 0
        Line.CrossLine.XLineParts0.Length = 0.6
        Line.CrossLine.XLineParts0.pattern = enmLineCrossPattern.Circle
        Return Line
    End Function
    ''' <summary>
    ''' 合成デバッグ時のみ用
    ''' </summary>
    Public Shared Function RectLine() As Line_Property
        ' Derived from CircleLine, so it keeps the 0.6 length and the interval of 1. It swaps the
        ' marks to rectangles and uses a 0.1-wide base line.
        Dim Line As Line_Property = CircleLine()
        Line.BasicLine.SolidLine.Width = 0.1
        Line.CrossLine.XLineParts0.pattern = enmLineCrossPattern.Rectangle
        Return Line
    End Function
    ''' <summary>
    ''' 合成デバッグ時のみ用
    ''' </summary>
    Public Shared Function CircleDotLine() As Line_Property
        Dim Line As Line_Property = CircleLine()
        ' Hides the base line, so only the circle marks remain; RectDotLine does the same starting
        ' from RectLine.
        Line.BasicLine.pattern = enmLinePattern.InVisible
        Return Line
    End Function
    ''' <summary>
    ''' 合成デバッグ時のみ用
    ''' </summary>
    Public Shared Function RectDotLine() As Line_Property
        Dim Line As Line_Property = RectLine()
        Line.BasicLine.pattern = enmLinePattern.InVisible
        Return Line
    End Function
    ''' <summary>
    ''' 波線(不可視線?)を表す線形の設定を返します．
    ''' </summary>
    Public Shared Function SideLine() As Line_Property
        ' Reuses RailLine's cross-line setup, hides the base line and doubles the mark density,
        ' giving marks 1 long every 0.5.
        Dim Line As Line_Property = clsBase.RailLine
        Line.BasicLine.pattern = enmLinePattern.InVisible
        Line.CrossLine.XLineParts0.Interval = 0.5
        Line.CrossLine.XLineParts0.Length = 1
        Return Line
    End Function
    ''' <summary>
    ''' Declared without a return type, so the Tile_Property comes back as Object and callers must
    ''' convert it.
    ''' </summary>
    Public Shared Function BlancTile()
        Dim Tile As Tile_Property = clsBase.Tile()
        Tile.TileCode = enmTilePattern.Blank
        Return Tile
    End Function
    ''' <summary>
    ''' タイル(塗りつぶし)の項目を全て初期化します
    ''' </summary>
    Public Shared Function Tile() As Tile_Property
        ' Built in the implicit return variable, like Line: a paint fill at density 1 whose line
        ' is the default line. The background colour is white but is switched off by BGColFlag.
        Tile.TileCode = enmTilePattern.Paint
        Tile.Line = clsBase.Line
        Tile.Density = 1
        Tile.BGColFlag = False
        Tile.BGCOLOR.setColor(Color.White)
        ' The tile mark takes the same defaults as Line() gives the cross-line marks.
        Tile.TileMark = Tile.Line.CrossLine.XLineParts0.TileMark
        Return Tile
    End Function
    Public Shared Function Arrow() As Arrow_Data
        ' There is no Return statement, so the function returns its implicit return variable with
        ' these defaults: no start or end arrow, type 0, width increment 2, Kakudo 50 and a line
        ' width ratio of 1.
        Arrow.End_Arrow_F = False
        Arrow.Start_Arrow_F = False
        Arrow.Type = 0
        Arrow.WidthPlus = 2
        Arrow.Kakudo = 50
        Arrow.LWidthRatio = 1
    End Function
End Class
