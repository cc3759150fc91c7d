' The values are fixed at 0, 1 and 2, so integers stored or cast from tAnd, tOr and tNone map back
' stably.
Namespace Frame.Logics
    ''' <summary> 
    ''' *** FIND,COUNT用条件結合区分 ***
    ''' Where句とJointTypeを参照して左優先・右優先で式を作成する関数必要
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum JointType
#Region "JointType"
        tAnd = 0
        tOr = 1
        tNone = 2
#End Region
    End Enum
End Namespace
