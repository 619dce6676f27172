' Nested value-type records for styling a mark, its tile fill and its label font. Mark_Property
' holds a Tile_Property and a Font_Property, and those in turn hold a Font_Body_Property, another
' Tile_Property and a Tile_Mark_Property, so assigning one copies each nested structure level
' shown here by value rather than sharing it.
Option Strict On

Public Structure Mark_Property
    ''' <summary>
    ''' Dim fields inside a Structure are Public, so every member here can be read and written from
    ''' anywhere.
    ''' </summary>
    Dim PrintMark As enmMarkPrintType
    Dim ShapeNumber As Short
    Dim Tile As Tile_Property
    Dim Line As Line_Property           '枠線
    Dim wordmark As String
    Dim WordFont As Font_Property
    Dim PictureNumber As Integer        '写真ファイルのリストナンバー
End Structure

Public Structure Tile_Mark_Property
    Dim PrintMark As enmMarkPrintType
    Dim ShapeNumber As Short
    Dim wordmark As String
    Dim WordFontName As String
    Dim PictureNumber As Integer
    Dim Kakudo As Single
    Dim Mark_Line_Color As colorARGB
End Structure

Public Structure Tile_Property
    Dim TileCode As enmTilePattern
    Dim Line As Line_Property
    Dim Density As Single
    Dim BGColFlag As Boolean
    Dim BGCOLOR As colorARGB
    Dim TileMark As Tile_Mark_Property
End Structure

Public Structure Font_Body_Property
    Dim Color As colorARGB
    Dim Size As Single
    Dim italic As Boolean
    Dim bold As Boolean
    Dim Underline As Boolean
    Dim Name As String
    Dim Kakudo As Integer
    Dim FringeF As Boolean
    Dim FringeWidth As Single
    Dim FringeColor As colorARGB
End Structure

Public Structure Font_Property
    Dim Body As Font_Body_Property
    Dim Tile As Tile_Property
    Dim frameLine As Line_Property
End Structure

Public Structure Font_Back_Property_
    Dim Tile As Tile_Property
    Dim Line As Line_Property
End Structure

Public Structure Magnification
    ''' <summary>
    ''' All three start at 0 in a new value, so Mul is zero until it is set.
    ''' </summary>
    Dim Xplus As Double					'X座標プラス
    Dim YPlus As Double					'Ｙ座標プラス
    Dim Mul As Double					'掛ける倍率
End Structure
