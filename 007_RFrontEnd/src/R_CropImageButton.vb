' A button that, when clicked, opens R_CropImageForm as a modal dialog owned by the button's form
' and passes the button itself to that dialog. If the dialog closes with OK, the button raises
' R_GetResult with the bytes last stored through _SetImageData. The frame color and sizes are only
' stored here and exposed through R_ICropImage. Exceptions are gathered in an R_Exception and
' shown by the owning R_FormBase.
Imports System.ComponentModel
Imports R_Common

Public Class R_CropImageButton
	Inherits R_RadButton
	Implements R_ICropImage

	''' <summary>
	''' Stays Nothing until _SetImageData is called, and keeps its value between clicks. An OK with
	''' no new call therefore raises the previous bytes.
	''' </summary>
	Private _ImageData As Byte() = Nothing

	Private _FrameColor As Color = Color.LightGreen
	<DefaultValue(GetType(Color), "LightGreen")>
	Public Property R_FrameColor As Color Implements R_ICropImage.R_FrameColor
		Get
			Return _FrameColor
		End Get
		Set(value As Color)
			_FrameColor = value
		End Set
	End Property

	Private _FrameSize As New Size(100, 100)
	Public Property R_FrameSize As Size Implements R_ICropImage.R_FrameSize
		Get
			Return _FrameSize
		End Get
		Set(value As Size)
			_FrameSize = value
		End Set
	End Property

	Private _FrameMinSize As New Size(100, 100)
	Public Property R_FrameMinSize As Size Implements R_ICropImage.R_FrameMinSize
		Get
			Return _FrameMinSize
		End Get
		Set(value As Size)
			_FrameMinSize = value
		End Set
	End Property

	Private _FrameMaxSize As New Size(500, 500)
	Public Property R_FrameMaxSize As Size Implements R_ICropImage.R_FrameMaxSize
		Get
			Return _FrameMaxSize
		End Get
		Set(value As Size)
			_FrameMaxSize = value
		End Set
	End Property

	Public Sub New()
		MyBase.New()

	End Sub

	Private Sub R_CropImageButton_Click(sender As Object, e As EventArgs) Handles Me.Click
		Dim lcRtn As R_Exception = New R_Exception()

		Try
			Using loFrmCrop As R_CropImageForm = New R_CropImageForm()

			If loFrmCrop IsNot Nothing Then
				loFrmCrop.Owner = Me.FindForm()
				loFrmCrop.R_CropImageButton = Me
				loFrmCrop.StartPosition = FormStartPosition.CenterScreen
				Dim ldlgRes As DialogResult = loFrmCrop.ShowDialog()

				If ldlgRes = Windows.Forms.DialogResult.OK Then
					' The argument is passed ByRef, so a handler can replace _ImageData.
					RaiseEvent R_GetResult(_ImageData)
				End If
			End If
			End Using
		Catch ex As Exception
			lcRtn.Add(ex)
		End Try

		If lcRtn.Haserror Then
			' Runs outside the Try, and the cast throws if the button's form is not an R_FormBase.
			CType(Me.FindForm(), R_FormBase).R_DisplayException(lcRtn)
		End If
	End Sub

	''' <summary>
	''' Has to be called before the dialog closes with OK, or R_GetResult carries stale or Nothing
	''' data.
	''' </summary>
	Friend Sub _SetImageData(poImageData As Byte())
		_ImageData = poImageData
	End Sub

	Public Event R_GetResult(ByRef poImageResult As Byte())

End Class
