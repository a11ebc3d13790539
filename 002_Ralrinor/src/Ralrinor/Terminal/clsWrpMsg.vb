Option Explicit On 

Imports System.Threading


Namespace Ralrinor.Terminal
	''' <summary>
	''' Wraps frmWrpMsg as a modal message: settings are copied into the form, the form is shown,
	''' and its return code is kept afterwards.
	''' </summary>
	Public Class clsWrpMsg

#Region "Variables"

		Private WithEvents frmMessage As New frmWrpMsg
		Private WithEvents tmrClose As System.Windows.Forms.Timer
		Private mstrImgFile As String
		Private mintRtnCode As Integer
		Private mintSelection As Integer
		Public gstrRtnCode As String

#End Region

		WriteOnly Property pImgFile() As String
			Set(ByVal Value As String)
				mstrImgFile = Value
			End Set
		End Property

		WriteOnly Property pSelection() As Integer
			Set(ByVal Value As Integer)
				mintSelection = Value
			End Set
		End Property

		ReadOnly Property pRtnCode() As String
			Get
				' Returns the stored integer code converted to text, so 2 becomes "2".
				Return mintRtnCode
			End Get
		End Property

		''' <summary>
		''' Call once per instance: the form is created with the field and disposed here, after its
		''' return code has been read.
		''' </summary>
		Sub ShowMessageBox()
			frmMessage.pImgFile = mstrImgFile
			frmMessage.pSelection = mintSelection
			' ShowDialog blocks until the form closes, so the code read next is the one the form
			' left.
			frmMessage.ShowDialog()
			mintRtnCode = frmMessage.pRtnCode
			frmMessage.Dispose()
		End Sub

		Private Sub tmrClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
			Thread.Sleep(4000)
			frmMessage.Dispose()
			' Disposing the timer here stops further ticks, so this handler runs at most once.
			tmrClose.Dispose()
			gstrRtnCode = "OK"
		End Sub

	End Class
End Namespace
