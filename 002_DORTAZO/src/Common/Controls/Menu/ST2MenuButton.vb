' A menu button that stores a program ID and a display order, and configures itself from a text, a
' program ID, a category code, an image list and a context menu. SetProgInfo picks the image by
' category and enables the button when it has a context menu or a program ID. It shows an
' assignment hint tooltip only when a menu is given. IsValidProgInfo then reports whether both the
' text and the program ID are filled in.
Imports System.ComponentModel.Design

Namespace Common.Controls.Menu
    <ToolboxBitmap(GetType(System.Windows.Forms.Button))> _
    Public Class ST2MenuButton

#Region "定数宣言"

        ''' <summary>
        ''' Both fields start as empty strings, so an unassigned button reads as having no program.
        ''' </summary>
        Protected m_strProgID As String = ""  'プログラムID
        Protected m_strDispSEQ As String = ""  '表示順(機能の割当ての時に使用)
#End Region

#Region "コンポーネント デザイナで生成されたコード "

        Public Sub New()
            MyBase.New()

            'この呼び出しは、コンポーネント デザイナで必要です。
            InitializeComponent()

            '初期化を InitializeComponent() 呼び出しの後で追加します。

        End Sub

#End Region

#Region "プロパティアクセサ："
        '----------------------------------------------------------------------
        ' プログラムIDプロパティ
        '----------------------------------------------------------------------
        Public Property ProgID() As String
            Get
                Return m_strProgID
            End Get
            Set(ByVal Value As String)
                m_strProgID = Value
            End Set
        End Property
        '----------------------------------------------------------------------
        ' 表示順プロパティ
        '----------------------------------------------------------------------
        Public Property DispSEQ() As String
            Get
                Return m_strDispSEQ
            End Get
            Set(ByVal Value As String)
                m_strDispSEQ = Value
            End Set
        End Property
#End Region

#Region "メソッド："

        '----------------------------------------------------------------------
        ' プログラム情報設定
        '----------------------------------------------------------------------
        '[引　数]  strText - テキスト
        '          strProgID - プログラムID
        '          strKubun - 区分
        '          ilImageList - Imageリスト
        '          mnMyMenuAssignPopupMenu - コンテキストメニュー
        '[戻り値]  
        '[機能説明]  
        '----------------------------------------------------------------------
        Public Sub SetProgInfo(ByVal strText As String, ByVal strProgID As String, ByVal strKubun As String, _
                               ByVal ilImageList As ImageList, _
                               ByVal mnMyMenuAssignPopupMenu As ContextMenu)

            '機能情報を設定する
            Me.Text = strText                               'テキスト
            Me.ProgID = strProgID                           'プログラムID

            ' Category "01", "02" or "03" selects image 1, 2 or 3 of the given list. Any other
            ' code, including Nothing or "", detaches the list and sets index 0.
            Select Case strKubun
                Case "01"
                    'ImageList設定
                    Me.ImageList = ilImageList              'ImageList
                    Me.ImageIndex = 1                       'ImageIndex
                Case "02"
                    'ImageList設定
                    Me.ImageList = ilImageList              'ImageList
                    Me.ImageIndex = 2                       'ImageIndex
                Case "03"
                    'ImageList設定
                    Me.ImageList = ilImageList              'ImageList
                    Me.ImageIndex = 3                       'ImageIndex
                Case Else
                    Me.ImageList = Nothing
                    Me.ImageIndex = 0                       'ImageIndex
            End Select


            Me.ContextMenu = mnMyMenuAssignPopupMenu        'コンテキストメニュー

            ' Enabled when a context menu is supplied or a program ID is set. For example, no menu
            ' with ProgID "" leaves the button disabled, while no menu with any non-empty ProgID
            ' enables it.
            If Not mnMyMenuAssignPopupMenu Is Nothing Or Not Me.ProgID = "" Then
                '編集モード中は、活性
                Me.Enabled = True
            Else
                '通常モード中は状態
                Me.Enabled = False
            End If

            ' The hint tooltip depends only on whether a menu was passed, not on the program ID.
            If Not mnMyMenuAssignPopupMenu Is Nothing Then
                'デザインモードの場合はツールチップを設定する
                Me.ToolTipMessage = "マウスの右ボタンで、機能の割当て設定を行うことができます"
            Else
                '通常モードの場合はツールチップをクリア
                Me.ToolTipMessage = Nothing
            End If
        End Sub
        '----------------------------------------------------------------------
        ' プログラム情報登録有効性判定
        '----------------------------------------------------------------------
        '[引　数]  
        '[戻り値]  Boolean - True:登録済
        '[機能説明]  
        '----------------------------------------------------------------------
        Public Function IsValidProgInfo()
            IsValidProgInfo = False

            ' True only when both are non-empty. VB string comparison treats Nothing as equal to
            ' "", so an unset Text or ProgID counts as empty.
            If Not Me.Text = "" And Not Me.ProgID = "" Then
                IsValidProgInfo = True
            End If
        End Function

#End Region


    End Class

End Namespace
