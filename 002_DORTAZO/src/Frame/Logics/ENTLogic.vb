Namespace Frame.Logics
    ''' <summary>
    ''' Adds no members of its own, so every member comes unchanged from MAINLogic.
    ''' </summary>
    Public Class ENTLogic
        Inherits MAINLogic


    End Class
End Namespace
