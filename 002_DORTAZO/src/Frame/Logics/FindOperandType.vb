Namespace Frame.Logics
    ''' <summary> 
    ''' *** Find用演算子区分 ***
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum FindOperandType
#Region "FindOperandType"
        ''' <summary>
        ''' Implicit values run from 0 (NotIsNull) to 9 (Equals).
        ''' </summary>
        NotIsNull                   'IS_NOT_NULL
        IsNull                      'IS_NULL
        LeftLike                    'LIKE:%EXAMPLE
        RightLike                   '前方一致:EXAMPLE%
        RightEquals                 '前方一致:EXAMPLE%
        LeftEqual                   '完全一致:EXAMPLE%
        NotEquals                   '不一致:<>EXAMPLE
        RightThan                   'より大きい：
        LeftThan                    'より小さい：
        Equals                      '完全一致
#End Region
    End Enum
End Namespace
