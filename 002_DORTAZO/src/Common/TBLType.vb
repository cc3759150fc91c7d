Namespace Common

    ''' <summary>
    ''' テーブル挙動を設定
    ''' </summary>
    ''' <remarks>シグネチャレベル
    ''' </remarks>
    Public Enum TBLType
        ' MEMO: 実体は整数型

#Region "TBLType"
        ''' <summary>
        ''' Implicit values: System = 0, ST2App = 1, DSApp = 2.
        ''' </summary>
        System           'システムテーブルである
        ST2App              'ST2処理モジュールが使用するテーブルである
        DSApp               '地区ごとに異なるテーブル 2004-12-11
        Master              'マスタテーブルである
        Slip                '伝票テーブルである
#End Region

    End Enum

End Namespace
