Imports DORTAZO.Database
Imports DORTAZO.Common
Imports System.Data

Namespace Frame.Logics
    ''' <summary> 
    ''' クラス名: 項目の、結合条件を表します。  
    ''' </summary> 
    ''' <remarks> 
    ''' 検索時に使用する結合条件を定義します。
    ''' </remarks> 
    ''' <history> 
    ''' </history>
    <System.ComponentModel.DefaultPropertyAttribute("Value")> _
    Public Class JointValues
        ''' <summary>
        ''' The three entries are the plain keywords plus an empty string for no joint. GetJoint
        ''' builds its own padded text from JointType and does not read this array.
        ''' </summary>
        Private mJointValue() As String = {"AND", "OR", ""}
        ''' <summary> 
        ''' Proparity 名: Value
        ''' </summary> 
        ''' <remarks> 
        ''' 検索時に使用する結合条件
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public ReadOnly Property Value() As String()
            Get
                Return mJointValue
            End Get
        End Property
    End Class
    ''' <summary> 
    ''' クラス名: 項目の、演算子を表します。  
    ''' </summary> 
    ''' <remarks> 
    ''' 検索時に使用する演算子を定義します。
    ''' </remarks> 
    ''' <history> 
    ''' </history>
    <System.ComponentModel.DefaultPropertyAttribute("Value")> _
    Public Class FindOperandValue
        ''' <summary>
        ''' The list holds LIKE twice. GetOperand writes its own operator text from FindOperandType
        ''' and does not index this array.
        ''' </summary>
        Private mFindOperandValue() As String = {"NOT IS NULL", "IS NULL", "LIKE", "LIKE", ">=", "<=", "<>", ">", "<", "="}
        ''' <summary> 
        ''' Proparity 名: Value
        ''' </summary> 
        ''' <remarks> 
        ''' 検索時に使用する演算子
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public ReadOnly Property Value() As String()
            Get
                Return mFindOperandValue
            End Get
        End Property
    End Class
    ''' <summary> 
    ''' クラス名: 項目の定義  
    ''' </summary> 
    ''' <remarks> 
    ''' 定義する項目の定義をします
    ''' </remarks> 
    ''' <history> 
    ''' </history>
    Public Class CustomFieldItem
        Private mFieldName, mColName, mData As String
        ''' <summary> 
        ''' Proparity 名: FieldName 
        ''' </summary> 
        ''' <remarks> 
        ''' 定義する列項目を取得/設定します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Property FieldName() As String
            Get
                Return mFieldName
            End Get
            Set(ByVal Value As String)
                mFieldName = Value
            End Set
        End Property
        ''' <summary> 
        ''' Proparity 名: ColName 
        ''' </summary> 
        ''' <remarks> 
        ''' 定義する列タイトルを取得/設定します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Property ColName() As String
            Get
                Return mColName
            End Get
            Set(ByVal Value As String)
                mColName = Value
            End Set
        End Property
        ''' <summary> 
        ''' Proparity 名: Data
        ''' </summary> 
        ''' <remarks> 
        ''' 定義するデータを取得/設定します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Overridable Property Data() As String
            Get
                Return mData
            End Get
            Set(ByVal Value As String)
                mData = Value
            End Set
        End Property
        ''' <summary> 
        ''' Sub 名: New -1- 
        ''' </summary> 
        ''' <remarks> 
        ''' オブジェクト作成・初期化
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Sub New()
            MyBase.New()
        End Sub
        ''' <summary> 
        ''' Sub 名: New-2- 
        ''' </summary> 
        ''' <param name="inFieldName">定義名称</param>
        ''' <param name="inColName">定義タイトル</param>
        ''' <remarks> 
        ''' オブジェクト作成・初期化
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Sub New(ByVal inFieldName As String, _
                ByVal inColName As String)
            ' This overload leaves Data unset, so it stays Nothing until it is assigned.
            mFieldName = inFieldName
            mColName = inColName
        End Sub
    End Class
    ''' <summary> 
    ''' クラス名: 項目の定義  
    ''' </summary>
    Public Class FieldItem
        Inherits CustomFieldItem
        Private mIsDisplay As Boolean  'FieldをDisplayするか否か
        Private mIsFindKey As Boolean
        ''' <summary> 
        ''' Proparity 名: IsDisplay 
        ''' </summary> 
        ''' <remarks> 
        ''' 表示するか否かを示すフラグを取得します
        ''' </remarks>
        Public ReadOnly Property IsDisplay() As Boolean
            Get
                Return mIsDisplay
            End Get
        End Property
        ''' <summary> 
        ''' Proparity 名: IsFindKey 
        ''' </summary> 
        ''' <remarks> 
        ''' 検索キーの項目であるかを示すフラグを取得します
        ''' </remarks>
        Public ReadOnly Property IsFindKey() As Boolean
            Get
                Return mIsFindKey
            End Get
        End Property
        ''' <summary> 
        ''' Sub 名: New 
        ''' </summary> 
        ''' <param name="inFieldName">格納フィールド名称</param>
        ''' <param name="inColName">表示タイトル</param>
        ''' <param name="DefaultData">デフォルト設定データ</param>
        ''' <param name="IsFindKey">検索時にキーの項目となる場合True</param>
        ''' <param name="IsDisplay">画面上に表示するか否か</param>
        ''' <remarks> 
        ''' オブジェクト作成・初期化
        ''' </remarks>
        Sub New(ByVal inFieldName As String, _
                ByVal inColName As String, _
                Optional ByVal DefaultData As String = "", _
                Optional ByVal IsFindKey As Boolean = False, _
                Optional ByVal IsDisplay As Boolean = True)

            ' FieldName, ColName and Data go through the base class properties. The two flags can
            ' only be fixed here because their properties are read-only.
            FieldName = inFieldName
            ColName = inColName
            Data = DefaultData
            mIsDisplay = IsDisplay
            mIsFindKey = IsFindKey
        End Sub
    End Class
    ''' <summary> 
    ''' クラス名: 検索項目の定義  
    ''' </summary>
    Public Class FindItem
        Inherits CustomFieldItem
        ''' <summary>
        ''' This field and the Data property below hide the base class Data. A reference typed as
        ''' CustomFieldItem reads a different value from one typed as FindItem.
        ''' </summary>
        Private mData As String
        Private mDataType As FindDataTypeList  'Data型
        Private mOperand As FindOperandType    '"="/LIKE/">="/"<="/"<"/">" Etc..
        Private mJoint As JointType   'And/Or
        Private mUseForEveryTime As Boolean
        Private OperandVal As New FindOperandValue
        Private JointVal As New JointValues

        ''' <summary> 
        ''' Fun 名: GetJoint 
        ''' </summary> 
        ''' <remarks> 
        ''' 結合条件の出力処理
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Private Function GetJoint() As String
            ' Every result is five characters wide, padded with spaces. tNone yields only spaces,
            ' so the last condition ends without a trailing keyword.
            Select Case mJoint
                Case JointType.tNone : Return "     "
                Case JointType.tAnd : Return " AND "
                Case JointType.tOr : Return " Or  "
            End Select
        End Function
        ''' <summary> 
        ''' Fun 名: GetOperand 
        ''' </summary> 
        ''' <remarks> 
        ''' 演算子の出力処理
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Private Function GetOperand() As String
            Dim sJointStr As String
            Dim strWork As String = Me.Data

            ' dtString data is always quoted, with embedded single quotes doubled. Other types
            ' stay bare only when they parse as an invariant-culture number: "12.5" and "1e3" stay
            ' bare, but "1,000" is quoted because Float allows no thousands separator.
            If Me.DataType = FindDataTypeList.dtString Then
                strWork = "'" & Replace(strWork, "'", "''") & "'"
            ElseIf IsNumericLiteral(strWork) Then
                strWork = strWork
            Else
                strWork = "'" & Replace(strWork, "'", "''") & "'"
            End If

            Select Case mOperand
                Case FindOperandType.Equals : sJointStr = FieldName & " = " & strWork
                Case FindOperandType.NotEquals : sJointStr = FieldName & " <> " & strWork
                Case FindOperandType.LeftEqual : sJointStr = FieldName & " <= " & strWork
                Case FindOperandType.RightEquals : sJointStr = FieldName & " >= " & strWork
                Case FindOperandType.LeftLike
                    ' Every single quote is removed here, including the wrapping and any doubled
                    ' quotes added above. The value is then wrapped again with a trailing %: Data
                    ' abc on CODE gives (CODE LIKE 'abc%').
                    strWork = strWork.Replace("'", "")
                    strWork = "'" & strWork & "%'"
                    sJointStr = FieldName & " LIKE " & strWork
                Case FindOperandType.RightLike
                    ' Same stripping as LeftLike, with the % placed first: Data abc on CODE gives
                    ' (CODE LIKE '%abc').
                    strWork = strWork.Replace("'", "")
                    strWork = "'%" & strWork & "'"
                    sJointStr = FieldName & " LIKE " & strWork
                Case FindOperandType.LeftThan : sJointStr = FieldName & " < " & strWork
                Case FindOperandType.RightThan : sJointStr = FieldName & " > " & strWork
                ' The null tests ignore Data and the quoting worked out above.
                Case FindOperandType.IsNull : sJointStr = FieldName & " Is Null "
                Case FindOperandType.NotIsNull : sJointStr = FieldName & " Is Not Null "
            End Select
            ' Each condition is wrapped in parentheses, so the joint added after it links whole
            ' conditions.
            Return "(" & sJointStr & ")"
        End Function
        ''' <summary> 
        ''' Fun 名: GetConditionValue -1- 
        ''' </summary> 
        ''' <remarks> 
        ''' 出力文字列を返します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function GetConditionValue() As String
            ' The joint comes after the condition, so it links this item to the one that follows.
            ' Operand LeftLike, Data A and Joint tAnd on CODE give "(CODE LIKE 'A%') AND ".
            Return (GetOperand() & GetJoint())
        End Function

        Private Shared Function IsNumericLiteral(ByVal sValue As String) As Boolean
            Dim dWork As Decimal
            ' Nothing counts as non-numeric. Float accepts surrounding spaces, a leading sign, a
            ' decimal point and an exponent, all read with the invariant culture, so a comma is
            ' never taken as a decimal separator.
            Return sValue IsNot Nothing AndAlso _
                   Decimal.TryParse(sValue, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dWork)
        End Function

        ''' <summary> 
        ''' Proparity 名: Data 
        ''' </summary> 
        ''' <remarks> 
        ''' 条件値を取得/設定
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Overrides Property Data() As String
            Get
                Return mData
            End Get
            Set(ByVal Value As String)
                mData = Value
            End Set
        End Property
        ''' <summary> 
        ''' Fun 名: Value 
        ''' </summary> 
        ''' <remarks> 
        ''' 表示する値を取得
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function Value() As String
            ' Only dtString gets quotes here, and embedded quotes are kept as they are.
            Dim sRet As String = Data
            If Me.mDataType = FindDataTypeList.dtString Then
                sRet = "'" & sRet & "'"
            End If
            Return sRet
        End Function
        ''' <summary> 
        ''' Proparity 名: Joint 
        ''' </summary> 
        ''' <remarks> 
        ''' 結合条件-1-を取得/設定します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Property Joint() As JointType '条件の結合種類
            Get
                Return mJoint
            End Get
            Set(ByVal Value As JointType)
                mJoint = Value
            End Set
        End Property
        ''' <summary> 
        ''' Proparity 名: Operand 
        ''' </summary> 
        ''' <remarks> 
        ''' 演算子-1-を取得/設定します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Property Operand() As FindOperandType '色々な演算子
            Get
                Return mOperand
            End Get
            Set(ByVal Value As FindOperandType)
                mOperand = Value
            End Set
        End Property
        ''' <summary> 
        ''' Fun 名: DataType 
        ''' </summary> 
        ''' <remarks> 
        ''' 条件項目のデータ型を返却します。
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function DataType() As FindDataTypeList
            Return (mDataType)
        End Function
        ''' <summary> 
        ''' Fun 名: IsUseForEveryTime 
        ''' </summary> 
        ''' <remarks> 
        ''' 条件設定の継承（True=ON）情報を返却します。
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function IsUseForEveryTime() As Boolean
            Return (mUseForEveryTime)
        End Function
        ''' <summary> 
        ''' Sub 名: New 
        ''' </summary> 
        ''' <remarks> 
        ''' オブジェクト作成時、初期化文字列を格納します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Sub New(ByVal inFieldName As String, _
                ByVal inDataType As FindDataTypeList, _
                ByVal inData As String, _
                Optional ByVal inOperand As FindOperandType = FindOperandType.LeftLike, _
                Optional ByVal inJoint As JointType = JointType.tAnd, _
                Optional ByVal UseForEveryTime As Boolean = False)
            ' When omitted, Operand defaults to LeftLike and Joint to tAnd, the same defaults as
            ' FindFieldList.Add.
            MyBase.New()
            FieldName = inFieldName
            Data = inData
            mDataType = inDataType
            Operand = inOperand
            Joint = inJoint
            mUseForEveryTime = UseForEveryTime
        End Sub
    End Class
    ''' <summary> 
    ''' クラス名: 項目の定義  
    ''' </summary> 
    ''' <remarks> 
    ''' 項目の定義をします。
    ''' </remarks> 
    ''' <history> 
    ''' </history>
    Public Class ControlItem
        Inherits CustomFieldItem
        Private mData As String
        ''' <summary>
        ''' This placeholder control is replaced by whatever the constructor receives.
        ''' </summary>
        Private moControl As New System.Windows.Forms.Control
        ''' <summary> 
        ''' Proparity 名: Data 
        ''' </summary> 
        ''' <remarks> 
        ''' クラス内に保有するデータを取得／設定します。
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Overrides Property Data() As String
            Get
                Return mData
            End Get
            Set(ByVal Value As String)
                mData = Value
            End Set
        End Property
        ''' <summary> 
        ''' Proparity 名: ItmeControl 
        ''' </summary> 
        ''' <remarks> 
        ''' クラス内に保有するコントロールオブジェクト取得／設定します。
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Property ItmeControl() As Windows.Forms.Control
            Get
                Return moControl
            End Get
            Set(ByVal Value As Windows.Forms.Control)
                moControl = Value
            End Set
        End Property
        ''' <summary> 
        ''' Sub 名: New 
        ''' </summary> 
        ''' <param name="oControl">クラスに格納するコントロールオブジェクト</param>
        ''' <remarks> 
        ''' オブジェクト作成時、初期化文字列を格納します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Sub New(ByRef oControl As Windows.Forms.Control)
            Try
                ItmeControl = oControl
                ' Data is a snapshot of the control's Text at construction, so later edits to the
                ' control do not change it. A Nothing control makes this read fail. The error is
                ' only shown in a message box and the item is still created.
                Data = moControl.Text
            Catch x As System.Exception
                MsgBox(x.Message)
            End Try

        End Sub
    End Class
    ''' <summary> 
    ''' クラス名: ソート項目の定義  
    ''' </summary> 
    ''' <remarks> 
    ''' ソート項目の定義をします。
    ''' </remarks> 
    ''' <history> 
    ''' </history>
    Public Class SortItem
        Inherits CustomFieldItem
        Private mSort As SortTypeList
        Private mData As String
        ''' <summary> 
        ''' Proparity 名: Data 
        ''' </summary> 
        ''' <remarks> 
        ''' クラス内に保有するデータを取得／設定します。
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Overrides Property Data() As String
            Get
                Return mData
            End Get
            Set(ByVal Value As String)
                mData = Value
            End Set
        End Property
        ''' <summary> 
        ''' Sub 名: New 
        ''' </summary> 
        ''' <param name="inFieldName">定義名称</param>
        ''' <param name="SortFieldType">ソートタイプ（ None/昇順/降順  ）</param>
        ''' <remarks> 
        ''' オブジェクト作成、初期化文字列を格納します
        ''' </remarks>
        Sub New(ByVal inFieldName As String, _
                ByVal SortFieldType As SortTypeList)
            Dim sWorkData As String
            ' Any value other than None and Asc is written as DESC. The sort text keeps a trailing
            ' space: CODE with Asc gives "CODE ASC ". None is refused with a warning and leaves
            ' Data as Nothing, but the item is still built.
            If Not (SortFieldType = SortTypeList.None) Then
                If SortFieldType = SortTypeList.Asc Then
                    sWorkData = inFieldName & " ASC "
                Else
                    sWorkData = inFieldName & " DESC "
                End If
            Else
                MsgBox("ソートタイプを指定してください", MsgBoxStyle.Exclamation)
                sWorkData = Nothing
            End If
            ' mData here is SortItem's own field, the one returned by this class's Data property.
            FieldName = inFieldName
            mSort = SortFieldType
            mData = sWorkData
        End Sub
    End Class
    ''' <summary> 
    ''' クラス名: コレクション定義
    ''' </summary> 
    ''' <remarks> 
    ''' コレクションオブジェクト定義
    ''' </remarks> 
    ''' <history> 
    ''' </history>
    Public Class CustomFieldList
        ''' <summary>
        ''' Any object can be stored here. The typed accessors in the subclasses cast with CType and
        ''' throw InvalidCastException on an item of another type.
        ''' </summary>
        Public Items As System.Collections.ArrayList
        ''' <summary> 
        ''' Sub 名: New 
        ''' </summary> 
        ''' <remarks> 
        ''' オブジェクト作成時、アイテムオブジェクトの初期化を行います
        ''' </remarks>
        Sub New()
            Items = New System.Collections.ArrayList
        End Sub
        ''' <summary> 
        ''' Fun 名: Field-1- 
        ''' </summary> 
        ''' <param name="Index">取得するオブジェクトの添え字</param>
        ''' <remarks> 
        ''' 指定された添え字のオブジェクトを返却します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function Field(ByVal Index As Integer) As CustomFieldItem
            ' Index is zero-based. An index out of range throws ArgumentOutOfRangeException from
            ' ArrayList.
            Return (CType(Items(Index), CustomFieldItem))
        End Function

        ''' <summary> 
        ''' Fun 名: Field -2-
        ''' </summary> 
        ''' <param name="sName">オブジェクト名称</param>
        ''' <remarks> 
        ''' 指定されたオブジェクト名称のオブジェクトを返却します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function Field(ByVal sName As String) As CustomFieldItem
            ' The first item whose FieldName equals the name, or Nothing.
            For Each oItem As CustomFieldItem In Items
                If oItem.FieldName = sName Then Return oItem
            Next
            Return Nothing
        End Function

        ''' <summary> 
        ''' Fun 名: Count 
        ''' </summary> 
        ''' <remarks> 
        ''' アイテムの数を返却します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function Count() As Integer
            Return (Items.Count)
        End Function
        ''' <summary> 
        ''' Fun 名: CommaText 
        ''' </summary> 
        ''' <remarks> 
        ''' アイテムの文字を ","で区切って返却します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function CommaText() As String
            Dim i As Integer
            Dim sWork As String
            ' Each Data is followed by a comma, and the last comma is cut below: items A and B
            ' give "A,B". With no items the result is Nothing, not an empty string.
            For i = 0 To Items.Count - 1
                sWork &= Field(i).Data & ","
            Next
            If sWork IsNot Nothing Then
                sWork = sWork.Substring(0, sWork.Length - 1)
            End If
            Return sWork
        End Function
        ''' <summary> 
        ''' Sub 名: Add 
        ''' </summary> 
        ''' <param name="oItem">アイテム</param>
        ''' <remarks> 
        ''' アイテムをリストに追加します
        ''' </remarks>
        Public Sub Add(ByVal oItem As CustomFieldItem)
            ' This base Add does no duplicate check. The FieldList, SortFieldList and
            ' DisplayCtrlList overloads reject a repeated name before adding.
            Items.Add(oItem)
        End Sub
    End Class
    ''' <summary> 
    ''' クラス名: 検索項目コレクション定義
    ''' </summary> 
    ''' <remarks> 
    ''' 検索項目コレクションオブジェクト定義
    ''' </remarks> 
    ''' <history> 
    ''' </history>
    Public Class FindFieldList
        Inherits CustomFieldList
        ''' <summary> 
        ''' Sub 名: New
        ''' </summary> 
        ''' <remarks> 
        ''' オブジェクト作成
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Sub New()
            MyBase.New()
        End Sub
        ''' <summary> 
        ''' Sub 名: Add 
        ''' </summary> 
        ''' <remarks> 
        ''' 定義オブジェクトへの 利用項目アイテムの追加を行います。
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Sub Add(ByVal inFieldName As String, _
                Optional ByVal DataType As FindDataTypeList = FindDataTypeList.dtString, _
                Optional ByVal DefaultData As String = "", _
                Optional ByVal DefaultOperand As FindOperandType = FindOperandType.LeftLike, _
                Optional ByVal DefaultJoint As JointType = JointType.tAnd, _
                Optional ByVal UseForEveryTime As Boolean = False)
            ' There is no duplicate check here, so the same column can be added more than once.
            ' Fields by name then finds only the first.
            Items.Add(New FindItem(inFieldName, DataType, DefaultData, DefaultOperand, DefaultJoint, UseForEveryTime))
        End Sub
        ''' <summary> 
        ''' Proparity 名: Fields 
        ''' </summary> 
        ''' <remarks> 
        ''' 定義オブジェクトより、指定番号の 検索項目アイテムを返却します。
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Default Public ReadOnly Property Fields(ByVal Index As Integer) As FindItem
            Get
                Return (CType(Items(Index), FindItem))
            End Get
        End Property
        ''' <summary> 
        ''' Proparity 名: Fields 
        ''' </summary> 
        ''' <remarks> 
        ''' 指定カラムにて、検索項目アイテムを返却します。
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Default Public ReadOnly Property Fields(ByVal FieldName As String) As FindItem
            Get
                ' Returns Nothing when no item has that FieldName, and the first match when
                ' several do.
                Dim retItem As FindItem = Nothing
                Dim intWork As Integer
                For intWork = 0 To Count() - 1
                    If (Field(intWork).FieldName = FieldName) Then
                        retItem = (CType(Items(intWork), FindItem))
                        Exit For
                    End If
                Next
                Return (retItem)
            End Get
        End Property
    End Class
    ''' <summary> 
    ''' クラス名: リスト項目コレクション定義
    ''' </summary> 
    ''' <remarks> 
    ''' リスト項目コレクションオブジェクト定義
    ''' </remarks> 
    ''' <history> 
    ''' </history>
    Public Class FieldList
        Inherits CustomFieldList
        ''' <summary> 
        ''' Sub 名: 「New」 
        ''' </summary> 
        ''' <remarks> 
        ''' オブジェクト作成
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Sub New()
            MyBase.New()
        End Sub
        ''' <summary> 
        ''' Sub 名: Add 
        ''' </summary> 
        ''' <param name="inFieldName">定義カラム</param>
        ''' <param name="inColName">定義タイトル</param>
        ''' <param name="DefaultData">デフォルトデータ</param>
        ''' <param name="IsFindKey">検索キー列</param>
        ''' <param name="IsDisplay">表示/非表示</param>
        ''' <remarks> 
        ''' 定義オブジェクトへのアイテムの追加を行います。
        ''' </remarks>
        Public Sub Add(ByVal inFieldName As String, _
                       ByVal inColName As String, _
                       Optional ByVal DefaultData As String = "", _
                       Optional ByVal IsFindKey As Boolean = False, _
                       Optional ByVal IsDisplay As Boolean = True)

            Dim ii As Integer
            ' Names are compared with String.Equals, which is case-sensitive, so CODE and code are
            ' both accepted. A duplicate only raises a message box: the first item stays and no
            ' exception reaches the caller.
            For ii = 0 To Items.Count - 1
                If Me.Fields(ii).FieldName.Equals(inFieldName) Then
                    MsgBox("同一名称のフィールド名は登録できません。", MsgBoxStyle.Critical, "FieldList.FieldItem")
                    Exit Sub
                End If
            Next
            Items.Add(New FieldItem(inFieldName, inColName, DefaultData, IsFindKey, IsDisplay))
        End Sub
        ''' <summary> 
        ''' Proparity 名: IsFindKeys 
        ''' </summary> 
        ''' <remarks> 
        ''' 定義オブジェクト内の番号指定された定義の IsFindKey プロパティを返却します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public ReadOnly Property IsFindKeys(ByVal Index As Integer) As Boolean
            Get
                Return (CType(Items(Index), FieldItem).IsFindKey)
            End Get
        End Property
        ''' <summary> 
        ''' Proparity 名: Fields 
        ''' </summary> 
        ''' <remarks> 
        ''' 定義オブジェクト内の numberプロパティを返却します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Default Public ReadOnly Property Fields(ByVal Index As Integer) As FieldItem
            Get
                Return (CType(Items(Index), FieldItem))
            End Get
        End Property
        ''' <summary> 
        ''' Proparity 名: Fields 
        ''' </summary> 
        ''' <remarks> 
        ''' 定義オブジェクト内の FieldNameプロパティを返却します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Default Public ReadOnly Property Fields(ByVal FieldName As String) As FieldItem
            Get
                ' Returns Nothing when no name matches, and the first match when several do.
                Dim retItem As FieldItem = Nothing
                Dim intWork As Integer
                For intWork = 0 To Count() - 1
                    If (Field(intWork).FieldName = FieldName) Then
                        retItem = (CType(Items(intWork), FieldItem))
                        Exit For
                    End If
                Next
                Return (retItem)
            End Get
        End Property
    End Class
    ''' <summary> 
    ''' クラス名: ソート項目コレクション定義
    ''' </summary> 
    ''' <remarks> 
    ''' ソート項目コレクションオブジェクト定義
    ''' </remarks> 
    ''' <history> 
    ''' </history>
    Public Class SortFieldList
        Inherits CustomFieldList
        ''' <summary> 
        ''' Sub 名: 「New」 
        ''' </summary> 
        ''' <remarks> 
        ''' オブジェクト作成
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Sub New()
            MyBase.New()
        End Sub
        ''' <summary> 
        ''' Sub 名: Add 
        ''' </summary> 
        ''' <param name="inFieldName">定義カラム</param>
        ''' <param name="SortType">並び順</param>
        ''' <remarks> 
        ''' 定義オブジェクトへのアイテムの追加を行います。
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Sub Add(ByVal inFieldName As String, _
                       ByVal SortType As SortTypeList)

            Dim ii As Integer
            ' Same case-sensitive check as FieldList.Add. A rejected duplicate keeps the first
            ' sort direction.
            For ii = 0 To Items.Count - 1
                If Me.Fields(ii).FieldName.Equals(inFieldName) Then
                    MsgBox("同一名称のフィールド名は登録できません。", MsgBoxStyle.Critical, "FieldList.FieldItem")
                    Exit Sub
                End If
            Next
            ' A None sort type still adds an item whose Data is Nothing.
            Items.Add(New SortItem(inFieldName, SortType))
        End Sub
        ''' <summary> 
        ''' Proparity 名: Fields 
        ''' </summary> 
        ''' <remarks> 
        ''' 定義オブジェクト内の numberプロパティを返却します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Default Public ReadOnly Property Fields(ByVal Index As Integer) As SortItem
            Get
                Return (CType(Items(Index), SortItem))
            End Get
        End Property
        ''' <summary> 
        ''' Proparity 名: Fields 
        ''' </summary> 
        ''' <remarks> 
        ''' 定義オブジェクト内の FieldNameプロパティを返却します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Default Public ReadOnly Property Fields(ByVal FieldName As String) As SortItem
            Get
                Dim retItem As SortItem = Nothing
                Dim intWork As Integer
                For intWork = 0 To Count() - 1
                    If (Field(intWork).FieldName = FieldName) Then
                        retItem = (CType(Items(intWork), SortItem))
                        Exit For
                    End If
                Next
                Return (retItem)
            End Get
        End Property
    End Class
    ''' <summary> 
    ''' クラス名: 画面コントロール保持オブジェクト
    ''' </summary> 
    ''' <remarks> 
    ''' 画面コントロール保持オブジェクト定義
    ''' </remarks> 
    ''' <history> 
    ''' </history>
    Public Class DisplayCtrlList
        Inherits CustomFieldList
        ''' <summary> 
        ''' Sub 名: New
        ''' </summary> 
        ''' <remarks> 
        ''' オブジェクト作成
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Sub New()
            MyBase.New()
        End Sub
        ''' <summary> 
        ''' Sub 名: Add
        ''' </summary> 
        ''' <param name="inControl">追加する画面コントロール</param>
        ''' <remarks> 
        ''' 画面コントロールの追加を行います
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Sub Add(ByRef inControl As Windows.Forms.Control)
            Dim ii As Integer
            For ii = 0 To Items.Count - 1
                ' Controls are matched by Name with a case-sensitive comparison. A duplicate is
                ' refused with a message and not added.
                If Me.InControl(ii).Name.Equals(inControl.Name) Then
                    MsgBox("同一名称のオブジェクトは登録できません。", MsgBoxStyle.Critical)
                    Exit Sub
                End If
            Next

            Items.Add(New ControlItem(inControl))
            ' ControlItem's constructor takes no name, so FieldName is set here. InControl by name
            ' finds items through it.
            CType(Items(Items.Count - 1), ControlItem).FieldName = inControl.Name
        End Sub
        ''' <summary> 
        ''' Proparity 名: InControl 
        ''' </summary> 
        ''' <remarks> 
        ''' 画面オブジェクト内の indexプロパティで指定された、コントロールオブジェクトを返却します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Default Public ReadOnly Property InControl(ByVal Index As Integer) As Windows.Forms.Control '画面
            Get
                Return (CType(Items(Index), ControlItem).ItmeControl)
            End Get
        End Property
        ''' <summary> 
        ''' Proparity 名: InControl 
        ''' </summary> 
        ''' <remarks> 
        ''' 画面オブジェクト内の FieldNameプロパティで指定された、コントロールオブジェクトを返却します
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Default Public ReadOnly Property InControl(ByVal FieldName As String) As Windows.Forms.Control '画面
            Get
                ' Returns Nothing when no control with that name was added.
                Dim ii As Integer
                For ii = 0 To Items.Count - 1
                    If CType(Items(ii), ControlItem).FieldName = FieldName Then
                        Return CType(Items(ii), ControlItem).ItmeControl
                    End If
                Next
                Return Nothing
            End Get
        End Property
    End Class
    ''' <summary> 
    ''' クラス名: ダイヤログロジック共通クラス
    ''' </summary> 
    ''' <remarks> 
    ''' ※（注意）Getter/Setter をプログラム内で未利用の場合、それらを定義しますと、
    '''  項目アイテムの値で 0 が設定されます。（必須チェックなどで有効なものが存在しません）
    ''' </remarks> 
    ''' <history> 
    ''' </history>
    Public Class DLGLogic
        ''' <summary>
        ''' Page size applied by the constructor.
        ''' </summary>
        Protected Const DEF_ROWCOUNT As Integer = 30
        Private MaxNum As Integer
        Private mCurrentRow As Integer
        Private mCurrentPage As Boolean '最初か最後か
        Private mMoveClickedCnt As Integer
        Private mPagingRowCount As Integer
        Protected DB As New ST2DBAccess
        Protected DSet As New DataSet
        ''' <summary> 
        ''' 各項目の属性クラス
        ''' </summary>  
        Protected Fields As New FieldList
        Protected SortFields As New SortFieldList
        ''' <summary> 
        ''' 検索項目
        ''' </summary> 
        Protected FindFields As New FindFieldList
        ''' <summary> 
        ''' 画面アイテム（画面コントロール）
        ''' </summary> 
        Protected CtrlList As New DisplayCtrlList

        ''' <summary> 
        ''' Sub 名: New
        ''' </summary> 
        ''' <remarks> 
        ''' ページングレコード数初期化（30件）
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Sub New()
            ' This goes through the property, so the same range check applies; 30 always passes
            ' it.
            PagingRowCount = DEF_ROWCOUNT
        End Sub
        ''' <summary> 
        ''' Sub 名: dataSetIni
        ''' </summary> 
        ''' <remarks> 
        ''' テーブルの基本となるデータテーブルのスキーマ作成 
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Overridable Sub dataSetIni()
        End Sub
        ''' <summary> 
        ''' Fun 名: TotalRowCount
        ''' </summary> 
        ''' <remarks> 
        ''' データ総数取得
        ''' 戻り値：データ総数
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Protected Overridable Function TotalRowCount() As Long
        End Function
        ''' <summary> 
        ''' Proparity 名: PagingRowCount
        ''' </summary> 
        ''' <remarks> 
        ''' ページングレコード数を取得/設定する
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Overridable Property PagingRowCount() As Integer
            Get
                Return mPagingRowCount
            End Get
            Set(ByVal Value As Integer)
                '件数範囲チェック
                If Value < 1 Then
                    ' Values below 1 are refused with a warning and the previous size is kept, so
                    ' a zero or negative size never reaches the paging arithmetic.
                    MsgBox("ページングレコード数は1以上に設定してください", MsgBoxStyle.Exclamation, "PagingRowCount")
                Else
                    mPagingRowCount = Value
                End If
            End Set
        End Property
        ''' <summary> 
        ''' Proparity 名: CurrentPage
        ''' </summary> 
        ''' <remarks> 
        ''' カレントページを取得/設定する
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Protected Overridable Property CurrentPage() As Boolean
            Get
                Return mCurrentPage
            End Get
            Set(ByVal Value As Boolean)
                ' Setting True advances one page and False goes back one. The stored flag records
                ' only the direction of the last move.
                mCurrentPage = Value
                '値がTrueの場合
                If mCurrentPage = True Then
                    'ｸﾘｯｸ回数をｶｳﾝﾄ(+1)
                    MoveClickedCnt = MoveClickedCnt + 1
                    ' Moving forward wraps to the first page once the start row reaches the total.
                    ' With 30 rows per page and 75 rows, clicks give rows 30 and 60, then 90,
                    ' which is at least 75, so row and count both reset to 0. TotalRowCount
                    ' returns 0 unless overridden, so without an override every forward move
                    ' returns to row 0.
                    mCurrentRow = MoveClickedCnt * PagingRowCount
                    If mCurrentRow >= TotalRowCount() Then
                        mCurrentRow = 0
                        MoveClickedCnt = 0
                    End If
                Else
                    ' Going back from the first page stays at row 0 and never reaches a negative
                    ' row. With 30 rows per page, going back from count 1 gives count 0 and row 0.
                    ' Going back again gives count -1 and row -30, which is reset to 0 with count
                    ' 0.
                    MoveClickedCnt = MoveClickedCnt - 1
                    'ｸﾘｯｸ回数からｶﾚﾝﾄ行を計算(-1)
                    mCurrentRow = MoveClickedCnt * PagingRowCount
                    'ｶﾚﾝﾄ行が0の場合
                    If mCurrentRow <= 0 Then
                        'ｶﾚﾝﾄ行=0、クリック回数=0とする
                        mCurrentRow = 0
                        MoveClickedCnt = 0
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' CurrentPage reads and writes the count through this property, so an override changes the
        ''' paging arithmetic too.
        ''' </summary>
        Protected Overridable Property MoveClickedCnt() As Integer
            Get
                Return mMoveClickedCnt
            End Get
            Set(ByVal Value As Integer)
                mMoveClickedCnt = Value
            End Set
        End Property
        ''' <summary> 
        ''' Fun 名: GetDataView
        ''' </summary> 
        ''' <param name="strTbNm">テーブル名</param>
        ''' <param name="strSQL">WHERE句</param>
        ''' <param name="strSort">ソート条件</param>
        ''' <remarks> 
        ''' DATAVIEWの取得
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function GetDataView(ByVal strTbNm As String, ByVal strSQL As String, ByVal strSort As String) As DataView
            ' The filter and sort are DataView expressions applied in memory to a table already in
            ' DSet, not SQL sent to the database. CurrentRows leaves out deleted rows.
            Dim dv As New DataView(Me.DSet.Tables(strTbNm), strSQL, strSort, DataViewRowState.CurrentRows)
            Return (dv)
        End Function
        ''' <summary> 
        ''' Fun 名: SetSeqNum
        ''' </summary> 
        ''' <param name="dtView">現在のデータテーブル画面</param>
        ''' <remarks> 
        ''' 現在のデータテーブルのシーケンスNOを挿入する
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function SetSeqNum(ByVal dtView As DataView) As DataView
            Dim i As Integer
            For i = 0 To dtView.Count - 1
                ' Numbers start at 1 and follow the view's current sort order. They are written
                ' into the underlying rows, so the table must have a SEQ column.
                dtView.Item(i)("SEQ") = i + 1
            Next
            Return dtView
        End Function
        ''' <summary> 
        ''' Sub 名: SetCBData
        ''' </summary> 
        ''' <param name="kindCD">コンボの区分コード値</param>
        ''' <remarks> 
        ''' コンボボックスのデータテーブルへのデータ格納処理
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Sub SetCBData(ByVal kindCD As String)

            Dim dtAdp As ST2DataAdapter

            Dim sSQL As String

            DB.CnOpen()

            'データの取得
            sSQL = ""
            sSQL &= "SELECT SND_ID_CD, "
            sSQL &= "       SND_ID_NM "
            sSQL &= "  FROM MSND "
            ' The code is embedded as a string literal with its quotes doubled.
            sSQL &= " WHERE SND_CLS_KBN='" & Replace(kindCD, "'", "''") & "' "

            dtAdp = DB.CreateDataAdapter(sSQL)
            ' Rows land in a DSet table named after kindCD itself. GetCBData and GetCBDataNm later
            ' look the table up by that same name.
            DB.Fill(DSet, kindCD, dtAdp)
            dtAdp = Nothing
            sSQL = Nothing
            DB.CnClose()
        End Sub
        ''' <summary> 
        ''' Fun 名: GetCBData
        ''' </summary> 
        ''' <param name="kindCD">コンボの区分コード値</param>
        ''' <param name="flg">ブランク設定</param>
        ''' <remarks> 
        ''' コンボボックスのデータ設定処理
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function GetCBData(ByVal kindCD As String, ByVal flg As Boolean) As ArrayList
            ' SetCBData must have loaded this kindCD first. Otherwise Tables returns Nothing and
            ' reading Rows throws NullReferenceException.
            Dim dtTbl As DataTable = DSet.Tables(kindCD)
            Dim arrList As ArrayList

            arrList = New ArrayList

            ' With flg True the blank entry comes first, so list index 0 is the empty choice and
            ' the codes start at index 1.
            If flg = True Then
                'ブランク追加
                arrList.Add(New DORTAZO.Common.ComboData("", ""))
            End If

            Dim ii As Integer
            'データ追加
            For ii = 0 To dtTbl.Rows.Count - 1
                arrList.Add(New DORTAZO.Common.ComboData(CStr(dtTbl.Rows(ii).Item("SND_ID_CD")), CStr(dtTbl.Rows(ii).Item("SND_ID_NM"))))
            Next

            dtTbl = Nothing
            Return arrList
        End Function
        ''' <summary> 
        ''' Fun 名: GetCBDataNm
        ''' </summary> 
        ''' <param name="kindCD">コンボの区分文字列</param>
        ''' <param name="keyCD">コード数値</param>
        ''' <remarks> 
        ''' コード数値からコンボボックスの項目値を取得する
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function GetCBDataNm(ByVal kindCD As String, ByVal keyCD As String) As String
            Dim dtTbl As DataTable
            Dim strRtnNm As String = ""

            dtTbl = DSet.Tables(kindCD)
            Dim ii As Integer
            For ii = 0 To dtTbl.Rows.Count - 1
                ' Returns the first matching name, or an empty string when the code is not in the
                ' table.
                If dtTbl.Rows(ii).Item("SND_ID_CD") = keyCD Then
                    strRtnNm = CStr(dtTbl.Rows(ii).Item("SND_ID_NM"))
                    Exit For
                End If
            Next

            dtTbl = Nothing
            Return (strRtnNm)
        End Function
        ''' <summary> 
        ''' Sub 名: CreateDataTable
        ''' </summary> 
        ''' <param name="tableName">テーブル名称</param>
        ''' <param name="sql">SQLⅠ</param>
        ''' <remarks> 
        ''' データテーブルの作成と初期データ格納
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Sub CreateDataTable(ByVal tableName As String, ByVal sql As String)

            Dim dtAdp As ST2DataAdapter
            ' Errors are logged and shown with message SYS012 but not rethrown, so the caller
            ' carries on with whatever the table holds. The connection is closed in Finally either
            ' way.
            Try
                DB.CnOpen()
                dtAdp = DB.CreateDataAdapter(sql)
                DB.Fill(DSet, tableName, dtAdp)
                dtAdp = Nothing
            Catch ex As System.Exception
                'EventLog書き込みログエラー出力
                ST2ErrorManager.WriteLog(ex)
                ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(ex))
            Finally
                DB.CnClose()
                dtAdp = Nothing
            End Try
        End Sub
        ''' <summary> 
        ''' Fun 名: getDataSet
        ''' </summary> 
        ''' <remarks> 
        ''' DataSetオブジェクトの返却
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function getDataSet() As DataSet
            Return (DSet)
        End Function
        ''' <summary> 
        ''' Fun 名: GetTb
        ''' </summary> 
        ''' <param name="tbNm">テーブル名称</param>
        ''' <remarks> 
        ''' 指定されたデータテーブルオブジェクト返却
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function GetTb(ByVal tbNm As String) As DataTable
            Dim dtTbl As DataTable

            dtTbl = DSet.Tables(tbNm)
            Return (dtTbl)
        End Function
        ''' <summary> 
        ''' Sub 名: ClearDtSet
        ''' </summary> 
        ''' <remarks> 
        ''' DataSet クリア
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Sub ClearDtSet()
            ' DataSet.Clear removes rows from every table but keeps the tables and their columns,
            ' so combo tables loaded by SetCBData are emptied as well.
            DSet.Clear()
        End Sub

        Public Function QuotedStr(ByVal sSrc As String) As String
            ' Embedded quotes are doubled and the result is wrapped: ab'c gives 'ab''c'.
            Return "'" & Replace(sSrc, "'", "''") & "'"
        End Function

        Public Function SetNothing(ByVal Objt As Object) As Boolean
            If Not Objt Is Nothing Then
                Objt = Nothing
            End If
        End Function
    End Class
End Namespace
