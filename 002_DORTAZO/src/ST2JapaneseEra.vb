''' <summary>
''' 元号
''' </summary>
''' <remarks>
''' 日付処理にて使用
''' </remarks>
Public Enum ST2JapaneseEra
#Region "ST2JapaneseEra"
    ''' <summary>
    ''' Eras are in chronological order with values 0 to 4. Adding a later era belongs after
    ''' Reiwa.
    ''' </summary>
    Meiji   '明治
    Taisyo  '大正 
    Syowa   '昭和
    Heisei  '平成
    Reiwa   '令和

#End Region


End Enum
