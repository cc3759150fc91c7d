' Sets up a main-screen form in two ways. The constructor that takes a screen type ID passes it,
' with an empty string as the second argument, to the base form, builds the designer components,
' and turns on KeyPreview so the form sees key presses before its controls. The parameterless
' constructor only calls the base default constructor and builds the components.
Namespace Frame.Forms

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''     MAIN画面フォームクラス(MASTERレコード画面用)
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Public Class MMRForm

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     コンストラクタ
        ''' </summary>
        ''' <param name="strFormTypeID">画面タイプID</param>
        ''' <remarks>
        ''' </remarks>
        ''' --------------------------------------------------------------------------------
        Public Sub New(ByVal strFormTypeID As String)

            '初期化
            MyBase.New(strFormTypeID, "")

            'この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

            'CAncel2Eventの判定をトリックテストで行うため設定
            Me.KeyPreview = True
        End Sub

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     コンストラクタ
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' --------------------------------------------------------------------------------
        Public Sub New()
            ' This constructor does not set KeyPreview itself, so the typed constructor's early
            ' key handling is not set up here.
            MyBase.New()

            'この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

        End Sub

    End Class

End Namespace
