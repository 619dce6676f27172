' Shared enumerations and value records for map drawing: tile-map viewer settings, arrow and line
' styling, text size and alignment, shape and spatial-relation codes, mesh levels,
' coordinate-system and projection codes, degree-minute-second latitude and longitude, and
' picture-file entries with Exif data. Several enums use -1, 0 and 1 as their codes, so a newly
' created field, which starts at 0, holds the middle member rather than an unset one.
Option Strict On


  
'地図ビューアー用地図ファイル格納フォルダ
Public Structure strTileMapViewInfo
       Dim Visible As Boolean							'可視・不可視
       Dim AlphaValue As Integer						'アルファ値
       Dim TileMapDataSet As strTileMapData_Info						'地図ビューアー用地図ファイル格納フォルダ名
       Dim LastUserFolder As String					'前回使用したフォルダ
       Dim LastWorldFileFolder As String				'前回使用時ワールドファイルがあったフォルダ
       Dim DrawTiming As Integer						'描画タイミング
       '   *(タイル地図によってはキャッシュを書き込む時間の関係で地図の模様が途中まで描き終えている
       '   *状況から入れ替わる場合があるので、キャッシュを書き込まれた瞬間での描き直しを省く）

   End Structure

   Public Structure Arrow_Data
       ''' <summary>
       ''' Start and end arrows are separate switches, so either end, both ends or neither may be
       ''' on.
       ''' </summary>
       Public Start_Arrow_F As Boolean
       Public End_Arrow_F As Boolean
       Public Type As Integer
       Public Kakudo As Single
       Public LWidthRatio As Single
       Public WidthPlus As Single

   End Structure

   Public Enum enmDirection
       ''' <summary>
       ''' Only -1 and 1 are named, so the default 0 of an unassigned field matches neither member.
       ''' </summary>
       Reverse = -1
       Forward = 1
   End Enum

   '文字の配列情報
   Public Enum enmSize As Short
       ''' <summary>
       ''' The underlying type is Short, and the default 0 is Medium, giving a symmetric scale from
       ''' -2 to 2.
       ''' </summary>
       VerySmall = -2
       Small = -1
       Medium = 0
       Large = 1
       VaryLarge = 2
   End Enum
   '文字のレイアウト
   Public Enum enmHorizontalAlignment
       ''' <summary>
       ''' An unset alignment field is 0, which is Center, not Left.
       ''' </summary>
       Left = -1
       Center = 0
       Right = 1
   End Enum

   Public Enum enmVerticalAlignment
       Top = -1
       Center = 0
       Bottom = 1
   End Enum

   'クロスラインの種類 
   Public Enum enmLineCrossPattern As Short
       ''' <summary>
       ''' Stored as Short; under Option Strict On, turning an Integer into this enum needs an
       ''' explicit CType.
       ''' </summary>
       Line = 0			'直線
       Circle = 1			'円
       Rectangle = 2		'四角ダイアモンド型もこれでやる
       Mark = 3			'マーク
   End Enum

   Public Structure OptionalLine_Data_info
       ''' <summary>
       ''' Both flags start False in a new value and are set independently.
       ''' </summary>
       Dim Use_F As Boolean	'使用フラグ
       Dim Print_f As Boolean
       Dim Length As Single	'アクセサリーラインの長さ
       Dim Width As Single		'アクセサリーラインの幅
       Dim Color As colorARGB		'アクセサリーラインの色
   End Structure

   ''' <summary>
   ''' Adds a cross pattern, a spacing Interval and a Tile_Mark_Property to the fields of the plain
   ''' optional line record.
   ''' </summary>
   Public Structure Optional_X_Line_Data_info
       Dim Use_F As Boolean
       Dim pattern As enmLineCrossPattern
       Dim Length As Single
       Dim Width As Single
       Dim Color As colorARGB
       Dim Interval As Single
       Dim TileMark As Tile_Mark_Property
   End Structure

   Public Structure Parallel_Line_Data_info
       '平行線
       Dim P_Line_f As Boolean
       Dim Interval As Single
       '内部の線の色(黒以外の色指定)	確定
       Dim InnerColor_f As Boolean
       Dim InnerColor As colorARGB
       '中心線	確定
       Dim Center_Line_f As Boolean
       '中心線を平行線の程度で線種が進む
       Dim CenterLine_ParaLine_f As Boolean
       Dim P_CenterLine As Line_Basic_Data_Info
   End Structure

   Public Structure SolidLine_Data_Info
       Dim Color As colorARGB
       Dim Width As Single
   End Structure

   ''' <summary>
   ''' A new field defaults to 0, which is Round here and also in enmJoinPattern.
   ''' </summary>
   Public Enum enmEdge_Pattern As Short
       Round = 0
       Rectangle = 1
       Flat = 2
   End Enum

   Public Enum enmJoinPattern As Short
       Round = 0
       Bevel = 1
       Miter = 2
   End Enum

   Public Enum enmLineConnect As Short
       no = 0
       one = 1
       both = 2
       loopen = 3
   End Enum

   Public Enum enmLinePattern As Short
       ''' <summary>
       ''' InVisible is -1, so an unset pattern field defaults to Solid.
       ''' </summary>
       InVisible = -1
       Solid = 0
       BROKEN = 1
   End Enum

   Public Enum enmMarkPrintType
       Mark = 0
       Word = 1
       Picture = 2
   End Enum

   Public Enum enmTilePattern
       Point = 0
       HorizontalLine = 1
       VerticalLine = 2
       DiagonalLineRightUp = 3
       DiagonalLineRightDown = 4
       CrossLine = 5
       Saltire = 6
       Blank = 7
       Paint = 8
       Mark = 9
   End Enum

   Public Enum enmAttDataType
       Normal = 0
       Category = 1
       Strings = 2
       URL = 3
       URL_Name = 4
   End Enum

   Public Enum enmShape
       ''' <summary>
       ''' The undefined case is -1, so a new field starts at 0, PointShape, unless NotDeffinition
       ''' is assigned explicitly.
       ''' </summary>
       NotDeffinition = -1
       PointShape = 0
       LineShape = 1
       PolygonShape = 2
   End Enum

   Public Enum SpatialPointType
       ''' <summary>
       ''' Numbering starts at 1, so the default 0 of an unset field is not a named member.
       ''' </summary>
       SinglePoint = 1
       SPILine = 2
       SPIRect = 3
   End Enum

   Public Enum chvValue_on_twoValue
       chvOuter = -1
       chvJust = 0
       chvIN = 1
   End Enum

   Public Enum cstLinePolygonRelationd
       cstOuter = -1
       cstCross = 0
       cstInner = 1
   End Enum

   Public Enum cstRectangle_Cross
       ''' <summary>
       ''' Keeps the -1, 0 and 1 codes of cstLinePolygonRelationd and adds Inclusion as 2 and Equal
       ''' as 3.
       ''' </summary>
       cstOuter = -1
       cstCross = 0
       cstInner = 1
       cstInclusion = 2
       cstEqual = 3
   End Enum

   Public Enum enmMesh_Number
       ''' <summary>
       ''' mhNonMesh is -1, so mhFirst is the 0 default and the other levels count up to 6.
       ''' </summary>
       mhNonMesh = -1
       mhFirst = 0
       mhSecond = 1
       mhThird = 2
       mhHalf = 3
       mhQuarter = 4
       mhOne_Eighth = 5
       mhOne_Tenth = 6
   End Enum

   'フォルダの優先順位について
   Public Enum enmMapFolder_Default_info
       MapFolder = 0
       LastAccesdFolder = 1
   End Enum

#Region "地図構造バージョン情報"

   '地球：東京
   Public Enum enmZahyo_System_Info
       ''' <summary>
       ''' The default 0 is Zahyo_System_tokyo; the no-system case has to be assigned as -1
       ''' explicitly.
       ''' </summary>
       Zahyo_System_No = -1
       Zahyo_System_tokyo = 0
       Zahyo_System_World = 1
   End Enum

   '座標系状況情報
   Public Enum enmZahyo_mode_info
       Zahyo_No_Mode = -1				'座標系なし
       Zahyo_Ido_Keido = 0				'緯度経度座標系
       Zahyo_HeimenTyokkaku = 1		'矩形(直角座標平面
   End Enum

   Public Enum enmProjection_Info As Short
       ''' <summary>
       ''' The default 0 is prjSanson, not prjNo.
       ''' </summary>
       prjNo = -1					'論座標系＝投影法なし
       prjSanson = 0				'サンソン図法座標系
       prjSeikyoEntou = 1			'正横円筒図法座標系
       prjMercator = 2				'メルカトル図法
       prjMiller = 3				'ミラー図法
       prjLambertSeisekiEntou = 4	'ランベル正積円筒図法
   End Enum

   Public Enum enmLatLonPrintPattern
       DegreeMinuteSecond = 0
       DecimalDegree = 1
   End Enum

   ''' <summary>
   ''' Only Second holds a fraction; for example 35.5 degrees splits into Degree 35, Minute 30 and
   ''' Second 0.
   ''' </summary>
   Public Structure strDegreeMinuteSeconde
       Dim Degree As Integer
       Dim Minute As Integer
       Dim Second As Single
   End Structure

   Public Structure strLatLonDegreeMinuteSecond
       Dim LatitudeDMS As strDegreeMinuteSeconde
       Dim LongitudeDMS As strDegreeMinuteSeconde
   End Structure

   Public Structure strPointStrings
       Dim x As String
       Dim y As String
   End Structure


#End Region

#Region "画像ファイルのデータ"

   '画像ファイルのデータ
   Public Structure PictureFileListInfo
       Dim filename As String
       Dim rotation As Integer			'DirectionがNULL or Trueの時は０or１８０　Trueの時は９０or２７０
       Dim ScreenPosition As Point		'画像ウィンドウの位置
       'Exif情報での、FocalPlaneXResolution,FocalPlaneYResolution はFocalPlaneResolutionUnit単位で返る為
       'それぞれ横軸と縦軸の一ピクセルが何単位であるかが返る為　実際の横幅と高さの横幅を求めるには
       'Sizeと上記を掛けた値となる

       ' (ImageWidth / FocalPlaneXResolution) * FocalPlaneResolutionUnit

       Dim Visible As Boolean			'可視不可視
       Dim Exif As strExifProperty		'エクシフデータ
       Dim MapPos As PointF			'座標上の位置
       ''' <summary>
       ''' Bitmap is a reference type, so copying this structure shares one thumbnail object, and
       ''' disposing it through one copy affects every copy.
       ''' </summary>
       Dim ThumbsBMP As Bitmap			'サムネイル画像（最大40ピクセル）
   End Structure

   ''' <summary>
   ''' Digits on each side of the decimal point are kept as two separate Integer fields.
   ''' </summary>
   Public Structure strDecimalPointNumber
       Dim Left_Of_Decimal_Point As Integer
       Dim Right_Of_Decimal_Point As Integer

   End Structure
#End Region
