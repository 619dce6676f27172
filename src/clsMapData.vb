' Holds one map's data in memory. The header record's counts OBKNum, Kend, ALIN and LpNum say how
' many entries of ObjectKind, MPObj, MPLine and LineKind are in use. Nested structures describe
' object groups; objects with their names, centre points and line codes over time; lines with
' points and time ranges; and line kinds with per-group styles. The constructor runs init_MapData,
' which resets the data, and Clone and CopyTo copy the four arrays up to those counts through each
' structure's own Clone. Option Strict Off lets the Object results of Array.Clone be assigned to
' typed arrays without casts.
Option Strict Off

Public Class clsMapData
    Public Structure Object_Names_Data
        Dim Name1 As String
        Dim Name2 As String

        ''' <summary>
        ''' Declared without a return type, so it returns Object. It joins the names with a slash,
        ''' so "A" and "B" give "A/B", or returns Name1 alone when Name2 is empty. An unset Name2
        ''' also compares equal to "" here.
        ''' </summary>
        Public Function connectNames()
            If Name2 <> "" Then
                Return Name1 & "/" & Name2
            Else
                Return Name1
            End If
        End Function
        Public Sub Reset()
            Name1 = ""
            Name2 = ""
        End Sub
    End Structure

    Public Structure LineCodeStac_Data
        Dim LineCode As Integer
        Dim NumOfTime As Integer
        Dim Times() As Start_End_Time_data
        ''' <summary>
        ''' Copies only the first NumOfTime entries of Times into a new array of exactly that
        ''' length, so Times must hold at least NumOfTime entries. With NumOfTime 0, the ReDim to -1
        ''' leaves an empty array.
        ''' </summary>
        Public Function Clone() As LineCodeStac_Data
            Clone = New LineCodeStac_Data()
            Clone.NumOfTime = Me.NumOfTime
            Clone.LineCode = Me.LineCode
            ReDim Clone.Times(Clone.NumOfTime - 1)
            For i As Integer = 0 To Clone.NumOfTime - 1
                Clone.Times(i) = Me.Times(i)
            Next
        End Function
    End Structure
    '------------------------------------------------------------------------------------
    Public Structure strMPObjDefAttData_Info
        Dim Title As String
        Dim Unit As String
        ''' <summary>
        ''' The data type is not stored. The getter derives it from Title and Unit through
        ''' clsGeneric, and the setter passes the value with Title and Unit to clsGeneric, so Title
        ''' and Unit are the only state kept.
        ''' </summary>
        Property AttDataType() As enmAttDataType
            Get
                Return clsGeneric.getAttDataType_From_TitleUnit(Title, Unit)
            End Get
            Set(ByVal value As enmAttDataType)
                clsGeneric.SetTitleUnit_from_AttDataType(value, Title, Unit)
            End Set
        End Property
        Dim MissingF As Boolean
    End Structure

    Public Enum enmObjectGoupType_Data
        NormalObject
        AggregationObject
    End Enum


    Public Structure strObjectGroup_Data
        '項目名:ObjectKind_Array  オブジェクトグループタイプ
        'データ型:Integer(整数型)  新規
        '備考:オブジェクトグループのタイプ
        '   必須  エラーメッセージ:オブジェクトグループのタイプを入力して下さい。
        '   選択データ
        '   設計時の初期値:NormalObject  説明:通常のオブジェクト
        '   AggregationObject  説明:集計オブジェクト
        Dim ObjectType As enmObjectGoupType_Data

        '項目名:ObjectKind_Array  オブジェクトグループ名
        'データ型:String(128)  新規
        '備考:ユーザで変更可能なオブジェクトグルーパの名称
        '   必須  エラーメッセージ:オブジェクトグループ名を入力して下さい。
        Dim Name As String

        '項目名:ObjectKind_Array  図形
        'データ型:Integer(整数型)  新規
        '備考:オブジェクトグループの図形
        '   必須  エラーメッセージ:オブジェクトグループの図形を入力して下さい。
        '   選択データ
        '   設計時の初期値:Square  説明:四角形
        '	    Circle  説明:円
        '	    Triangle  説明:三角形
        '	    EquilateralTriangle  説明:正三角形
        Dim Shape As enmShape

        '項目名:ObjectKind_Array  メッシュ
        'データ型:Integer(整数型)  新規
        '備考:オブジェクトグループの図形
        '   必須  エラーメッセージ:テクスチャを入力して下さい。
        '   選択データ
        '   設計時の初期値:NoHatching  説明：メッシュなし
        '	   Hatching_Dic00  説明：メッシュ00
        Dim Mesh As enmMesh_Number

        '項目名:ObjectKind_Array  色
        '備考:オブジェクトグループの色
        '   必須  エラーメッセージ:色を入力して下さい。
        Dim Color As colorARGB

        '項目名:ObjectKind_Array  オブジェクトグループのデフォルト属性参照数
        'データ型:Integer(整数型)  新規
        '備考:オブジェクトグループのデフォルト属性辞書の項目数を表す。オブジェクトグループグループが集計オブジェクトの場合にのみ０より大きい数字が入る。
        '   0以上
        Dim DefAttDataNum As Integer

        '項目名:ObjectKind_Array  オブジェクトグループのデフォルト属性参照
        'データ型:Structure Array 新規
        '備考:オブジェクトグループのデフォルト属性辞書。
        Dim DefAttSTC() As strMPObjDefAttData_Info

        '項目名:ObjectKind_Array  使用する種別
        'データ型:Array 新規
        '備考:オブジェクトグループで使用している線種を把握する
        '配列数   LpNum
        Dim UseLineType() As Boolean

        '項目名:ObjectKind_Array  使用する種別
        'データ型:Array 新規
        Dim UseObjectGroup() As Boolean

        ''' <summary>
        ''' Scalars and Color are assigned directly. Each array is copied with Array.Clone only when
        ''' it is present, so an array that is Nothing in the source stays Nothing in the copy.
        ''' </summary>
        Function Clone() As strObjectGroup_Data
            Clone = New strObjectGroup_Data()
            Clone.ObjectType = Me.ObjectType
            Clone.Name = Me.Name
            Clone.Shape = Me.Shape
            Clone.Color = Me.Color
            Clone.Mesh = Me.Mesh
            Clone.DefAttDataNum = Me.DefAttDataNum
            If Not Me.DefAttSTC Is Nothing Then
                Clone.DefAttSTC = Me.DefAttSTC.Clone()
            End If
            If Not Me.UseLineType Is Nothing Then
                Clone.UseLineType = Me.UseLineType.Clone()
            End If
            If Not Me.UseObjectGroup Is Nothing Then
                Clone.UseObjectGroup = Me.UseObjectGroup.Clone()
            End If
        End Function
    End Structure



    Public Structure strCompass_Attri
        Dim Visible As Boolean
        Dim Position As PointF
        Dim Mark As Mark_Property
        Dim dirWord As dirWord_Data
        Dim Font As Font_Property
    End Structure
    Public Structure dirWord_Data
        Dim East As String
        Dim West As String
        Dim North As String
        Dim South As String
    End Structure

    Public Structure strMap_data
        Dim MPVersion As Single
        Dim FileName As String
        Dim FullPath As String
        ''' <summary>
        ''' These four counts give the entries in use in ObjectKind, MPObj, LpNum-sized LineKind and
        ''' ALIN-sized MPLine. Clone and CopyTo loop by these counts, not by the array lengths.
        ''' </summary>
        Dim OBKNum As Integer
        Dim Kend As Integer
        Dim LpNum As Integer
        Dim ALIN As Integer
        Dim SCL As Single
        Dim SCL_U As String
        Dim Comment As String
        Dim Time_Mode As Boolean
        Dim Circumscribed_Rectangle As RectangleF
        Dim Zahyo As Zahyo_info
        Dim Detail As Map_Detail_Data
        Dim MapCompass As strCompass_Attri
    End Structure
    Public Structure strObj_Data
        Dim Number As Integer
        Dim Kind As Integer
        Dim Shape As enmShape
        Dim NumOfNameTime As Integer
        Dim NumOfCenterP As Integer
        Dim NumOfSuc As Integer
        Dim NumOfLine As Integer
        Dim Circumscribed_Rectangle As RectangleF
        Dim DefAttValue() As String
        Dim SucSTC() As Object_Succession_Data
        Dim NameTimeSTC() As Object_NameTimeStac_Data
        Dim CenterPSTC() As Object_CenterPoint_Data
        Dim LineCodeSTC() As LineCodeStac_Data

        ''' <summary>
        ''' NameTimeSTC and CenterPSTC are cloned without a Nothing check, so both must be allocated
        ''' before Clone is called. DefAttValue, SucSTC and LineCodeSTC may be Nothing.
        ''' </summary>
        Public Function Clone() As strObj_Data
            Clone = New strObj_Data()
            Clone.Number = Me.Number
            Clone.Kind = Me.Kind
            Clone.Shape = Me.Shape
            Clone.NumOfNameTime = Me.NumOfNameTime
            Clone.NumOfCenterP = Me.NumOfCenterP
            Clone.NumOfSuc = Me.NumOfSuc
            Clone.NumOfLine = Me.NumOfLine
            Clone.Circumscribed_Rectangle = Me.Circumscribed_Rectangle
            If Not Me.DefAttValue Is Nothing Then
                Clone.DefAttValue = Me.DefAttValue.Clone()
            End If
            If Not Me.SucSTC Is Nothing Then
                Clone.SucSTC = Me.SucSTC.Clone()
            End If
            Clone.NameTimeSTC = Me.NameTimeSTC.Clone()
            Clone.CenterPSTC = Me.CenterPSTC.Clone()
            If Not Me.LineCodeSTC Is Nothing Then
                ' LineCodeSTC is rebuilt entry by entry through LineCodeStac_Data.Clone.
                ' Array.Clone would leave every copied entry sharing the source's Times array,
                ' whereas this way each entry gets its own.
                ReDim Clone.LineCodeSTC(Me.LineCodeSTC.GetUpperBound(0))
                For i As Integer = 0 To Me.LineCodeSTC.GetUpperBound(0)
                    Clone.LineCodeSTC(i) = Me.LineCodeSTC(i).Clone
                Next
            End If
        End Function
    End Structure
    Public Structure strLine_Data
        Dim Number As Integer
        Dim NumOfPoint As Integer
        Dim Connect As enmLineConnect
        Dim NumOfLineUse As Long
        Dim Circumscribed_Rectangle As RectangleF
        Dim NumOfTime As Integer
        Dim Drawn As Boolean

        Dim LineTimeSTC() As Line_Time_Data
        Dim PointSTC() As PointF

        ''' <summary>
        ''' PointSTC and LineTimeSTC are cloned with no Nothing check, so both must exist before
        ''' Clone is called.
        ''' </summary>
        Public Function Clone() As strLine_Data
            Return New strLine_Data() With {
            .Number = Me.Number,
            .NumOfLineUse = Me.NumOfLineUse,
            .NumOfPoint = Me.NumOfPoint,
            .NumOfTime = Me.NumOfTime,
            .PointSTC = Me.PointSTC.Clone(),
            .Circumscribed_Rectangle = Me.Circumscribed_Rectangle,
            .Connect = Me.Connect,
            .Drawn = Me.Drawn,
            .LineTimeSTC = Me.LineTimeSTC.Clone()}

        End Function
    End Structure
    Public Structure strLKOjectGroup_Info
        Dim GroupNumber As Long
        Dim UseOnly As Boolean
        Dim Pattern As Line_Property
    End Structure
    Public Structure LineKind_Data
        Dim Name As String
        Dim NumofObjectGroup As Integer
        Dim ObjGroup() As strLKOjectGroup_Info
        Dim Mesh As enmMesh_Number

        ''' <summary>
        ''' Like LineCodeStac_Data.Clone, this copies only the first NumofObjectGroup entries into
        ''' an array of exactly that size, so ObjGroup must hold at least that many.
        ''' </summary>
        Public Function Clone() As LineKind_Data
            Clone = New LineKind_Data()
            Clone.Mesh = Me.Mesh
            Clone.Name = Me.Name
            Clone.NumofObjectGroup = Me.NumofObjectGroup
            ReDim Clone.ObjGroup(Me.NumofObjectGroup - 1)
            For i As Integer = 0 To Me.NumofObjectGroup - 1
                Clone.ObjGroup(i) = Me.ObjGroup(i)
            Next
        End Function
    End Structure
    Public Structure EnableMPLine_Data
        Dim LineCode As Integer
        Dim Kind As Integer
    End Structure
    Public Structure Fringe_Line_Info
        Dim code As Integer
        Dim Direction As Integer
    End Structure
    Public Structure Hennyu_Data
        Dim code As Integer
        Dim Name As String
        Dim Time As strYMD
        Dim Part As Boolean
    End Structure
    Public Structure LPatSek_Info
        Dim LKind As Integer
        Dim LkindPatNum As Integer
        Dim Name As String
        Dim Pat As Line_Property
    End Structure
    Public Structure Line_Time_Data
        Dim Kind As Integer
        Dim SETime As Start_End_Time_data
    End Structure
    Public Structure Map_Detail_Data
        Dim DistanceMeasurable As Boolean
        Dim ScaleVisible As Boolean
    End Structure
    Public Structure Object_CenterPoint_Data
        Dim Position As PointF
        Dim SETime As Start_End_Time_data
    End Structure
    Public Structure Object_NameTimeStac_Data
        Dim Names As Object_Names_Data
        Dim SETime As Start_End_Time_data
    End Structure
    Public Structure Object_Succession_Data
        Dim ObjectCode As Integer
        Dim Time As strYMD
    End Structure
    Public Structure Zahyo_info
        Dim Mode As enmZahyo_mode_info
        Dim System As enmZahyo_System_Info
        Dim HeimenTyokkaku_KEI_Number As Short
        Dim Projection As enmProjection_Info
        Dim CenterXY As PointF
    End Structure
    '処理変数データの初期設定	処理変数データは読み込む前にInit_MapDataする。
    Public Map As strMap_data
    Public ObjectKind() As strObjectGroup_Data
    Public MPObj() As strObj_Data

    Public LineKind() As LineKind_Data

    Public MPLine() As strLine_Data


    ''' <summary>
    ''' init_MapData sets this to True. Clone carries it over, but CopyTo leaves the target's value
    ''' unchanged.
    ''' </summary>
    Private _NoDataFlag As Boolean
    ''' <summary>
    ''' データの初期化を行います．
    ''' </summary>
    Public Sub New()
        ' Every instance starts from the reset state, and Clone overwrites that state afterwards.
        init_MapData()
    End Sub
    ''' <summary>
    ''' Replaces the target's header and reallocates its four arrays without Preserve, so the
    ''' target's previous entries are discarded. Each array is sized to this map's count, and a
    ''' count of 0 gives an empty array through ReDim to -1. Each entry is then copied through its
    ''' structure's Clone.
    ''' </summary>
    Public Sub CopyTo(ByRef MapData As clsMapData)
        With MapData
            .Map = Me.Map
            ReDim .ObjectKind(Me.Map.OBKNum - 1)
            ReDim .MPObj(Me.Map.Kend - 1)
            ReDim .MPLine(Me.Map.ALIN - 1)
            ReDim .LineKind(Me.Map.LpNum - 1)
            For i As Integer = 0 To Me.Map.OBKNum - 1
                .ObjectKind(i) = Me.ObjectKind(i).Clone()
            Next

            'MPObj
            For i As Integer = 0 To Me.Map.Kend - 1
                .MPObj(i) = Me.MPObj(i).Clone
            Next

            'ALIN
            For i As Integer = 0 To Me.Map.ALIN - 1
                .MPLine(i) = Me.MPLine(i).Clone()
            Next

            'LpNum
            For i As Integer = 0 To Me.Map.LpNum - 1
                .LineKind(i) = Me.LineKind(i).Clone()
            Next
        End With
    End Sub
    Public Function Clone() As clsMapData
        Clone = New clsMapData()
        ' Apart from also copying _NoDataFlag, this does the same work as CopyTo applied to the
        ' freshly reset instance.
        With Clone
            .Map = Me.Map
            ._NoDataFlag = Me._NoDataFlag
            ReDim .ObjectKind(Me.Map.OBKNum - 1)
            ReDim .MPObj(Me.Map.Kend - 1)
            ReDim .MPLine(Me.Map.ALIN - 1)
            ReDim .LineKind(Me.Map.LpNum - 1)
            For i As Integer = 0 To Me.Map.OBKNum - 1
                .ObjectKind(i) = Me.ObjectKind(i).Clone()
            Next

            'MPObj
            For i As Integer = 0 To Me.Map.Kend - 1
                .MPObj(i) = Me.MPObj(i).Clone
            Next

            'ALIN
            For i As Integer = 0 To Me.Map.ALIN - 1
                .MPLine(i) = Me.MPLine(i).Clone()
            Next

            'LpNum
            For i As Integer = 0 To Me.Map.LpNum - 1
                .LineKind(i) = Me.LineKind(i).Clone()
            Next
        End With
        Return Clone
    End Function
    Public Sub init_MapData()
        'Init_MapData
        ReDim MPObj(0)
        ReDim ObjectKind(0)
        ReDim LineKind(0)
        ReDim MPLine(10)
        With Map
            .FileName = ""
            .FullPath = ""
            ' Only the header fields listed in this block are reset. Others, such as
            ' Circumscribed_Rectangle, the projection and centre coordinates and the compass
            ' position, mark, words and font, are not touched here.
            .MPVersion = 11
            .ALIN = 0
            .Kend = 0
            .OBKNum = 0
            .LpNum = 0
            .SCL = 0
            .SCL_U = ""
            .Time_Mode = False
            .Comment = ""
            .Zahyo.Mode = enmZahyo_mode_info.Zahyo_No_Mode
            .Zahyo.System = enmZahyo_System_Info.Zahyo_System_No
            .Detail.DistanceMeasurable = True
            .Detail.ScaleVisible = True
            .MapCompass.Visible = True
        End With
        _NoDataFlag = True
    End Sub

End Class
