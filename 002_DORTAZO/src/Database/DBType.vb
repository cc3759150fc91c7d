Namespace Database

    ''' <summary>
    ''' データベース種類
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Enum DBType
        ' MEMO: 実体は整数型

#Region "DBType"
        ''' <summary>
        ''' UNKNOWN is 0, so an unset DBType variable reads as UNKNOWN.
        ''' </summary>
        UNKNOWN         'DB種類不明
        OLEDB           'MS-Jet
        ORACLE          'Oracle
        SQLSERVER       'MS-SqlServer
        ODBC
#End Region

    End Enum

End Namespace
