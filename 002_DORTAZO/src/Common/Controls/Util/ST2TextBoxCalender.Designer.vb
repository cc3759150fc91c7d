Imports DORTAZO.Common.Controls.Base

Namespace Common.Controls.Util
    Partial Public Class ST2TextBoxCalender
        Inherits ST2ControlBase
        '*****************************************************************************************************************
        'ファイルの上書き禁止
        'このコードはコンポーネント デザイナで必要です。
        'コンポーネント デザイナを使用して変更してください。
        '*****************************************************************************************************************

        'コンポーネントがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Windows フォーム デザイナで必要です。
        Private components As System.ComponentModel.IContainer

        'メモ : 以下のプロシージャは Windows フォーム デザイナで必要です。
        'Windows フォーム デザイナを使用して変更できます。  
        'コード エディタを使って変更しないでください。
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.SuspendLayout()
            components = New System.ComponentModel.Container()
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
