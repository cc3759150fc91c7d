Imports System.Windows.Forms
Imports DORTAZO.Common.App
Imports DORTAZO.Common.Util
Imports DORTAZO.Common.Controls
Imports DORTAZO.Database


Namespace Common.App

    ''' <summary>
    ''' アプリケーション
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public MustInherit Class ST2App

        ''' <summary>
        ''' フォームマネージャーオブジェクト
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Protected Shared m_frmManager As ST2FormManager

        ''' <summary>
        ''' システム情報オブジェクト
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Protected Shared m_siSystemInfo As ST2SystemInfo

        ''' <summary>
        ''' 会社情報オブジェクト
        ''' </summary>
        ''' <remarks></remarks>
        Protected Shared m_siCompanyInfo As New ST2CompanyInfo

        ''' <summary>
        ''' All state in this class is Shared, so instances carry nothing of their own.
        ''' </summary>
        Public Sub New()
        End Sub

#Region " セッション管理機能 "

        ''' <summary>
        ''' アプリケーション終了
        ''' </summary>
        ''' <returns>成功：True、失敗：False</returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function Quit() As Boolean

            ' Application.Exit asks every message loop to end and closes open forms, returning
            ' before they have finished; a form that refuses to close sets Cancel.
            Dim e As New System.ComponentModel.CancelEventArgs
            System.Windows.Forms.Application.Exit(e)
            Return Not e.Cancel

        End Function

#End Region

#Region " プロパティ "

        ''' <summary>
        ''' フォームマネージャーを取得します。
        ''' </summary>
        ''' <returns>フォームマネージャー</returns>
        ''' <remarks></remarks>
        Public Shared Function GetBaseFrmMgr() As ST2FormManager

            ' This is Nothing until a derived class assigns m_frmManager. ST2Form's close handlers
            ' call through it.
            Return m_frmManager

        End Function

        ''' <summary>
        ''' システム情報を取得します。
        ''' </summary>
        ''' <returns>システム情報オブジェクト</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSystemInfo() As ST2SystemInfo

            ' This is Nothing until a derived class assigns m_siSystemInfo. ST2Form.SetLabel reads
            ' the environment path from it.
            Return m_siSystemInfo

        End Function

#End Region

        ''' <summary>
        ''' 会社情報取得
        ''' </summary>
        ''' <returns>会社情報オブジェクト</returns>
        ''' <remarks></remarks>
        Public Shared Function GetCompanyInfo() As ST2CompanyInfo

            ' A single instance is created with the type and shared by every caller.
            Return m_siCompanyInfo

        End Function

    End Class

End Namespace
