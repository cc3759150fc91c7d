'********************************************************************************
'　　機能：システムエラークラス
'　　引数：なし
'　　戻値：なし
'********************************************************************************
Namespace Exception

    ''' <summary>
    ''' Marks system-level failures. It adds no state and only forwards each constructor to
    ''' ST2Exception, so its code and message handling is exactly the base class's.
    ''' </summary>
    Public Class SysException
        Inherits ST2Exception

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' A String argument binds to the base Object overload, so the code text itself becomes
        ''' Message, e.g. New SysException("E001").Message is "E001".
        ''' </summary>
        Public Sub New(ByVal ErrCode As String)
            MyBase.New(ErrCode)
        End Sub

        ''' <summary>
        ''' The base overload passes only ErrMessage to System.Exception, so the code is not kept
        ''' anywhere on the resulting object.
        ''' </summary>
        Public Sub New(ByVal ErrCode As String, ByVal ErrMessage As String)
            MyBase.New(ErrCode, ErrMessage)
        End Sub

    End Class

    '********************************************************************************
    '　　機能：ユーザー定義エラークラス
    '　　引数：なし
    '　　戻値：なし
    '********************************************************************************
    Public Class ST2Exception
        Inherits System.Exception

        '***********************************************************
        'フィールド定義
        '***********************************************************
        Protected m_ErrCd As String
        ''' <summary>
        ''' No constructor assigns these four fields. They stay Nothing until PropertySet is called,
        ''' and until then the getters below return Nothing.
        ''' </summary>
        Protected m_ErrCls As String
        Protected m_ErrMsg As String
        Protected m_ErrString As String

        '********************************************************************************
        '　　機能：コンストラクタ
        '　　引数：なし
        '　　戻値：なし
        '　　備考：発生間違い保存
        '********************************************************************************
        Public Sub New()
            ' Leaves Message at the framework's default text and every field Nothing.
            MyBase.New()
        End Sub
        '********************************************************************************
        '　　機能：コンストラクタ
        '　　引数：なし
        '　　戻値：なし
        '　　備考：発生間違い保存
        '********************************************************************************
        Public Sub New(ByVal ErrCode As Object)
            ' Accepts Object so any value can be given as a code. CStr converts it and the text
            ' becomes Message, e.g. the Integer 42 becomes "42".
            MyBase.New(CStr(ErrCode))
        End Sub

        '********************************************************************************
        '　　機能：コンストラクタ
        '　　引数：なし
        '　　戻値：なし
        '　　備考：発生間違い保存
        '********************************************************************************
        Public Sub New(ByVal ErrCode As String, ByVal ErrMessage As String)
            ' ErrCode is accepted but not stored; only ErrMessage reaches
            ' System.Exception.Message. GetErrMessage still returns Nothing, because m_ErrMsg is
            ' set only by PropertySet.
            MyBase.New(ErrMessage)
        End Sub

        '********************************************************************************
        '　　機能：Propertyセット
        '　　引数：なし
        '　　戻値：なし
        '　　備考：
        '********************************************************************************
        Protected Sub PropertySet(ByVal inCode As String, ByVal inClass As String, ByVal inMessage As String, ByVal inException As System.Exception)
            ' Protected, so only derived classes can fill in the details; each call overwrites all
            ' four fields.
            Me.m_ErrCd = inCode
            Me.m_ErrCls = inClass
            Me.m_ErrMsg = inMessage
            ' A missing inner exception is recorded as an empty string rather than Nothing, so
            ' m_ErrString is never Nothing after this method runs.
            If inException Is Nothing Then
                Me.m_ErrString = ""
            Else
                ' ToString keeps the inner exception's type, message and stack trace as one text
                ' rather than a reference to the exception object.
                Me.m_ErrString = inException.ToString
            End If
        End Sub

        '********************************************************************************
        '　　機能：エラーコード取得
        '　　引数：なし
        '　　戻値：なし
        '　　備考：
        '********************************************************************************
        Public Function GetErrCode() As String
            ' Returns the code recorded by PropertySet, not the value given to a constructor.
            Return Me.m_ErrCd
        End Function

        '********************************************************************************
        '　　機能：エラークラス名取得
        '　　引数：なし
        '　　戻値：なし
        '　　備考：
        '********************************************************************************
        Public Function GetClassName() As String
            ' Returns the class text recorded by PropertySet, which has no tie to the runtime type
            ' of this exception.
            Return Me.m_ErrCls
        End Function

        '********************************************************************************
        '　　機能：エラーメッセージ取得
        '　　引数：なし
        '　　戻値：なし
        '　　備考：
        '********************************************************************************
        Public Function GetErrMessage() As String
            ' Separate from the inherited Message property: a message passed to a constructor can
            ' be read only through Message.
            Return Me.m_ErrMsg
        End Function

    End Class

    '********************************************************************************
    '　　機能：
    '　　引数：なし
    '　　戻値：なし
    '********************************************************************************
    Public Class NoDataException
        Inherits ST2Exception

        ''' <summary>
        ''' Signals an empty result and, like its sibling classes, only forwards to ST2Exception.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal ErrCode As String)
            MyBase.New(ErrCode)
        End Sub

        Public Sub New(ByVal ErrCode As String, ByVal ErrMessage As String)
            MyBase.New(ErrCode, ErrMessage)
        End Sub

    End Class

    '********************************************************************************
    '　　機能：
    '　　引数：なし
    '　　戻値：なし
    '********************************************************************************
    Public Class DbUpdateException
        Inherits ST2Exception

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' As in SysException, a String code reaches the base Object overload and becomes Message.
        ''' </summary>
        Public Sub New(ByVal ErrCode As String)
            MyBase.New(ErrCode)
        End Sub

        Public Sub New(ByVal ErrCode As String, ByVal ErrMessage As String)
            MyBase.New(ErrCode, ErrMessage)
        End Sub

    End Class

    '********************************************************************************
    '　　機能：
    '　　引数：なし
    '　　戻値：なし
    '********************************************************************************
    Public Class DbLockException
        Inherits ST2Exception

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Differs from DbUpdateException only by type, so a Catch clause chooses between them by
        ''' class alone.
        ''' </summary>
        Public Sub New(ByVal ErrCode As String)
            MyBase.New(ErrCode)
        End Sub

        Public Sub New(ByVal ErrCode As String, ByVal ErrMessage As String)
            MyBase.New(ErrCode, ErrMessage)
        End Sub

    End Class

    '********************************************************************************
    '　　機能：データベースエラー
    '　　引数：なし
    '　　戻値：なし
    '********************************************************************************
    Public Class DbException
        Inherits ST2Exception

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Catch order matters: a Catch for ST2Exception placed first would also take this class
        ''' and every sibling.
        ''' </summary>
        Public Sub New(ByVal ErrCode As String)
            MyBase.New(ErrCode)
        End Sub

        Public Sub New(ByVal ErrCode As String, ByVal ErrMessage As String)
            MyBase.New(ErrCode, ErrMessage)
        End Sub

    End Class

    '********************************************************************************
    '　　機能：アプリケーション
    '　　引数：なし
    '　　戻値：なし
    '********************************************************************************
    Public Class AppException
        Inherits ST2Exception

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Message here is the code text, because the String overload reaches the base Object
        ''' constructor.
        ''' </summary>
        Public Sub New(ByVal ErrCode As String)
            MyBase.New(ErrCode)
        End Sub

        Public Sub New(ByVal ErrCode As String, ByVal ErrMessage As String)
            MyBase.New(ErrCode, ErrMessage)
        End Sub

    End Class

End Namespace
