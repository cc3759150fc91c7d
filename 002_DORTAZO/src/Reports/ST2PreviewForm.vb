Option Explicit On
Option Strict On

Imports CrystalDecisions.Windows.Forms

Namespace Reports
    ''' <summary>
    ''' ST2プレビューフォーム
    ''' </summary>
    Public Class ST2PreviewForm

        ''' <summary>
        ''' The title is set after InitializeComponent so it replaces the designer's Text.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            ' この呼び出しは Windows フォーム デザイナで必要です。
            InitializeComponent()

            ' InitializeComponent() 呼び出しの後で初期化を追加します。
            Text = "プレビュー"
        End Sub

    End Class
End Namespace
