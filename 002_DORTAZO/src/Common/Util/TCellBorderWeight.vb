Namespace Common.Util

    ''' <summary>
    ''' 罫線太さ
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Enum TCellBorderWeight
        ' MEMO: 実体は整数型

#Region "TCellBorderWeight"
        ''' <summary>
        ''' Values run from 0 to 4, and each matches the pixel width given in its comment, e.g.
        ''' bwThin = 2.
        ''' </summary>
        bwNone          '罫線を持たない
        bwHairline      '罫線を1pxの細罫線とする
        bwThin          '罫線を 2px の太い罫線とする
        bwMedium        '罫線を 3px の太い罫線とする
        bwThick         '罫線を 4px の太い罫線とする

#End Region

    End Enum

End Namespace
