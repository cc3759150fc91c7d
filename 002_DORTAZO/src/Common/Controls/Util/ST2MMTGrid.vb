' Declares ST2MMTGrid as a grid control that adds nothing of its own and inherits everything from
' ST2TrueDBGrid.
Imports System.ComponentModel

Imports C1.Win.C1TrueDBGrid
Imports DORTAZO.Common.Controls.Base

Namespace Common.Controls.Util

    ''' <summary>
    ''' ST2MMTGrid の概要の説明です。
    ''' </summary>
    <LicenseProvider(GetType(System.ComponentModel.LicenseProvider))> _
    Public Class ST2MMTGrid
        Inherits ST2TrueDBGrid

        Public Sub New()
        End Sub

    End Class

End Namespace
