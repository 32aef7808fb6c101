Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Namespace SolneviaRuntime

    ''' -----------------------------------------------------------------------------
    ''' Project	 : SolneviaRuntime
    ''' Class	 : SolneviaDefine
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 定数クラス
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Class SolneviaDefine

#Region "共通定数"
        Public Const SOLNEVIA_POINT_START_3D As String = "PointStart3D"
        Public Const SOLNEVIA_POINT_END_3D As String = "PointEnd3D"
        Public Const SOLNEVIA_LOCATION_3D As String = "Location3D"

        Public Const SOLNEVIA_TEXT_VALUE As String = "TextValue"

        ' Layer
        Public Const SOLNEVIA_LAYER_NAME As String = "LayerName"
        Public Const SOLNEVIA_LAYER_NEW As String = "LayerNew"
        Public Const SOLNEVIA_LAYER_COLOR As String = "LayerColor"
        Public Const SOLNEVIA_ACI_VALUE As String = "AciValue"
        Public Const SOLNEVIA_RGB_VALUE As String = "RgbValue"
        Public Const SOLNEVIA_ACI_COLOR As String = "AciColor"
        Public Const SOLNEVIA_RGB_COLOR As String = "RgbColor"

        Public Const SOLNEVIA_ANNOTATIVE As String = "Annotative"

        ' Line Type
        Public Const SOLNEVIA_LINETYPE_NAME As String = "LinetypeName"
        Public Const SOLNEVIA_LINETYPE_NEW As String = "LinetypeNew"
        Public Const SOLNEVIA_LINE_TYPE As String = "LineType"
        Public Const SOLNEVIA_LINE_SCALE As String = "LineScale"
        Public Const SOLNEVIA_LINE_WEIGHT As String = "LineWeight"

        Public Const SOLNEVIA_OBJECT_TYPE_LINE As String = "Line"

        Public Const SOLNEVIA_TEXT_HEIGHT As String = "TextHeight"
        Public Const SOLNEVIA_TEXT_ROTATION As String = "TextRotation"
        Public Const SOLNEVIA_TEXT_STYLE_NAME As String = "TextStyleName"


#End Region

#Region "基本定数"
        ''' <summary>
        ''' ACI 7 is the colour shown as white or black, depending on the background.
        ''' </summary>
        Public Const SOLNEVIA_ACI_COLOR_DEFAULT As Short = 7S
        Public Const SOLNEVIA_LEADER_DIMTAD_CENTER As Short = 0
        'Default invalid value indicating not initialized.
        Public Const SOLNEVIA_SYSTEM_DIMSCALE_VARIABLE As Double = -1.0
        'Default value of DIMTAD system variable
        Public Const SOLNEVIA_SYSTEM_DIMTAD As Integer = 0
        'Sun intensity.
        Public Const SOLNEVIA_SUN_INTENSITY As Integer = 1000

        Public Const SOLNEVIA_MAX_COLUMNDATA_NUMBER As Integer = 16

        '! Indicates an error state.
        Public Const SOLNEVIA_ERROR As Integer = -1

        'Structure to locate entities in the sample dwg.
        Public Structure EntityProperty
            ''' <summary>
            ''' Pairs an entity's id with its runtime class, so its type can be checked without
            ''' opening the object.
            ''' </summary>
            Public ObjectID As ObjectId
            Public ObjectType As RXClass
        End Structure

#End Region

        Public Enum ViewType
            NoCurrentView = 0
            ModelSpaceView = 1
            PaperSpaceView = 2
        End Enum

        ' *******************************************************************************
        '  Structure to contain the information of WallStyle table objects in acdbxxx.dwg
        ' *******************************************************************************
        Public Structure WallStyle
            '! WallStyle Object ID located at.
            Public ObjectID As ObjectId
            '! WallStyle layer name.
            Public Layer As String
            '! WallStyle layer offset value.
            Public Offset As Double

        End Structure

        ' *******************************************************************************
        '  Structure to contain the information of ColumnStyle table objects in acdbxxx.dwg
        ' *******************************************************************************
        Public Structure ColumnStyle
            '! ColumnStyle Object ID located at.
            Public ObjectID As ObjectId
            '! ColumnStyle layer name.
            Public Layer As String
            '! ColumnStyle layer offset value.
            Public Offset As Double

        End Structure

        ''' <summary>
        ''' SelectObjects takes this as a plain Integer. NoSelection sets neither single-pick nor
        ''' duplicate mode.
        ''' </summary>
        Public Enum SelectionType
            NoSelection = 0
            SingleSelection = 1
            MultiSelection = 2
            DynamicBlockRefSingleSelection = 3
            DynamicBlockRefMultiSelection = 4
        End Enum

        'メッセージ出力メソッド
        Public Enum WriteMode
            'デバックメッセージ(Debug用)
            DebugWrite = 0
            '出力メッセージ(通常)
            AcadCommandLine = 1
            'エラーメッセージ(参加システムの動作に影響のある時)
            MessageBoxCritical = 2
            '付加情報(特に処理に関わらない)
            MessageBoxInformation = 4
            'エラー(Debug用)
            EventLog = 8
        End Enum

        ''' <summary>
        ''' Each failure is its own power of two: 2^0 = 1 up to 2^8 = 256, with Success as 0. The
        ''' shown code assigns only one value at a time.
        ''' </summary>
        Public Enum Errcode
            Success = 0
            ' Basic error types
            Failure = 2 ^ 0
            InputError = 2 ^ 1
            ' Advaned error types
            TransactionError = 2 ^ 2
            AlreadyExistError = 2 ^ 3
            UnExistError = 2 ^ 4
            ErrorWithException = 2 ^ 5
            ErrorWithoutException = 2 ^ 6
            TooManyError = 2 ^ 7
            ' File handlinf error types
            UnExistFileError = 2 ^ 8
        End Enum
    End Class

End Namespace
