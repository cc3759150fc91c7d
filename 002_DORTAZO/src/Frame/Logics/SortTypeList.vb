Namespace Frame.Logics

    ''' <summary>
    ''' *** Sort区分 ***
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SortTypeList
#Region "SortTypeList"
        ''' <summary>
        ''' None is 0, the value of an unset variable. Asc is 1 and Desc is 2.
        ''' </summary>
        None                         '無条件
        Asc                         '昇順
        Desc                       '降順
#End Region
    End Enum

End Namespace
