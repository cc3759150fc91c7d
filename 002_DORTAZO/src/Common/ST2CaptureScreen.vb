Option Strict On
Option Explicit On 

Imports DORTAZO.Common

Namespace Common
	''' -----------------------------------------------------------------------
	''' ST2CaptureScreenクラス
	''' 	[Name]	ST2CaptureScreen
	''' 	[Detail]	画面ハードコピー取得クラス
	''' -----------------------------------------------------------------------
	''' 	[Notes]	特になし
	''' -----------------------------------------------------------------------
	''' 	[History]
	''' 		[CoverStory]	2005/08/10(Wed)
	''' -----------------------------------------------------------------------
	Public Class ST2CaptureScreen

#Region "メンバー変数定義"
		''' -----------------------------------------------------------------------
		''' メンバー変数定義
		''' -----------------------------------------------------------------------
		Private MemoryImg As System.Drawing.Bitmap
#End Region

#Region "イメージ取得"
		''' -----------------------------------------------------------------------
		''' SetFormImageToCaptureメソッド
		''' 	[Name]	SetFormImageToCapture
		''' 	[Meaning]	フォームイメージセット処理
		''' 	[Detail]	フォームイメージ取得処理
		''' -----------------------------------------------------------------------
		''' 	[In]	frm 			: System.Windows.Forms.Form
		''' 	[Out]	Function 		: なし
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/18(Thu)
		''' -----------------------------------------------------------------------
		Public Sub SetFormImageToCapture(ByVal frm As System.Windows.Forms.Form)

            Try
                Dim gformcomponent As System.Drawing.Graphics
                Dim gformmemory As System.Drawing.Graphics
                ' The capture reads from the form's window as it is on screen, so only what is
                ' currently visible there is copied.
                gformcomponent = frm.CreateGraphics()
                Dim formsize As System.Drawing.Size = frm.Size
                ' The bitmap takes the form's outer Size and the resolution of the form's
                ' Graphics. Only the client area is copied below, so the rest keeps the bitmap's
                ' initial pixels.
                MemoryImg = New System.Drawing.Bitmap(formsize.Width, formsize.Height, gformcomponent)
                gformmemory = System.Drawing.Graphics.FromImage(MemoryImg)
                ' Copies the client rectangle from the form's origin (0,0) on screen to the
                ' bitmap's origin (0,0).
                gformmemory.CopyFromScreen(frm.PointToScreen(System.Drawing.Point.Empty), System.Drawing.Point.Empty, frm.ClientSize)
                gformmemory.Dispose()
                gformcomponent.Dispose()

            Catch ex As System.Exception
                ' Failures are logged and shown as SYS012 rather than thrown. MemoryImg may then
                ' already point at a new bitmap that received no copy.
                ST2ErrorManager.WriteLog(ex)
                ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(ex))
            End Try

        End Sub

		''' -----------------------------------------------------------------------
		''' ResetBitmapImageメソッド
		''' 	[Name]	ResetBitmapImage
		''' 	[Meaning]	メモリイメージのクリア
		''' 	[Detail]		
		''' -----------------------------------------------------------------------
		''' 	[In]	なし
		''' 	[Out]	なし
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/19(Fri) 
		''' -----------------------------------------------------------------------
		Public Sub ResetBitmapImage()

            ' After this, GetFormImage returns Nothing until the next capture.
            MemoryImg = Nothing

        End Sub

		''' -----------------------------------------------------------------------
		''' GetFormImageメソッド
		''' 	[Name]	GetFormImage
		''' 	[Meaning]	画面イメージ取得
		''' 	[Detail]		
		''' -----------------------------------------------------------------------
		''' 	[In]	なし
		''' 	[Out]	なし
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory] 	2005/08/18(Thu)
		''' -----------------------------------------------------------------------
		Public Function GetFormImage() As System.Drawing.Bitmap

            ' Returns the stored instance itself, or Nothing before any capture. A later capture
            ' replaces the reference rather than drawing into this bitmap.
            GetFormImage = MemoryImg

        End Function

#End Region

    End Class
End Namespace
