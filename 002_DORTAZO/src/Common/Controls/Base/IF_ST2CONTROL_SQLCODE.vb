Namespace Common.Controls.Base

    ''' <summary>
    ''' ST2によるカスタムコントロール用インターフェースデータベースアクセスオブジェクト
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Interface IF_ST2CONTROL_SQLCODE

        ''' <summary>
        ''' SQLコードを変更しようとするときに発生するイベント
        ''' </summary>
        ''' <param name="Sender">イベントが発生したコントロールの、呼び出し元のインスタンス</param>
        ''' <param name="ChangedSQL">[in]変更後のSQLコード</param>
        ''' <remarks>
        ''' </remarks>
        <System.ComponentModel.Browsable(False)> _
        Event ChangeSQLCode( _
            ByVal Sender As Object, _
            ByVal ChangedSQL As String)


        ''' <summary>
        ''' SQLコードプロパティ
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        <System.ComponentModel.Browsable(False)> _
        Property SQLCode() As String


        ''' <summary>
        ''' SQLの編集を行う
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Sub EditSQLCode()

    End Interface

End Namespace
