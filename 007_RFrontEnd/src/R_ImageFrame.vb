' Draws a movable, resizable crop rectangle over a PictureBox and copies the pixels under it into
' a new bitmap. SetPictureBox hooks the mouse and paint events. MouseDown records which handle or
' area was hit, and each MouseMove shifts the matching frame edges by the mouse delta, clamps the
' frame into the box and repaints. MouseUp ends the drag. R_GenerateImage, called after
' SetPictureBox with an image loaded, cuts the frame area out into R_ImageResult.
Imports System.Drawing
Imports System.Windows.Forms

Public Class R_ImageFrame
	Implements R_ICropImage

	''' <summary>
	''' The order matters: GetNodeSelectable returns the first member whose rectangle contains the
	''' point, so the eight handles win over Inside. None maps to an empty rectangle and never
	''' matches.
	''' </summary>
	Private Enum PosSizableRect
		UpMiddle
		LeftMiddle
		LeftBottom
		LeftUp
		RightUp
		RightMiddle
		RightBottom
		BottomMiddle
		None
		Inside
	End Enum
	''' <summary>
	''' Frame in PictureBox client coordinates, also returned by ln. The mouse handlers change it
	''' directly.
	''' </summary>
	Public _ImageFrame As Rectangle = Nothing
	''' <summary>
	''' While False, growing past the right or bottom edge of the box ends the current drag.
	''' </summary>
	Private _AllowDeformingDuringMovement As Boolean = False
	Private _IsClick As Boolean = False
	''' <summary>
	''' Side length in pixels of each square handle drawn at the corners and edge midpoints.
	''' </summary>
	Private _SizeNodeRect As Integer = 5
	Private _Bmp As Bitmap = Nothing
	Private _PictureBox As PictureBox = Nothing
	Private _NodeSelected As PosSizableRect = PosSizableRect.None
	Private _OldX As Integer
	Private _OldY As Integer
	''' <summary>
	''' Set only when MouseDown lands inside the frame. It lets Inside and None drags move the whole
	''' frame.
	''' </summary>
	Private _Move As Boolean = False

	Public ReadOnly Property ln As Rectangle
		Get
			Return _ImageFrame
		End Get
	End Property

	Private _FrameColor As Color = Color.LightGreen
	Public Property R_FrameColor As Color Implements R_ICropImage.R_FrameColor
		Get
			Return _FrameColor
		End Get
		Set(value As Color)
			_FrameColor = value
		End Set
	End Property

	Private _FrameSize As New Size(100, 100)
	Public Property R_FrameSize As System.Drawing.Size Implements R_ICropImage.R_FrameSize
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

	Private _ImageResult As Image = Nothing
	Public ReadOnly Property R_ImageResult As Image
		Get
			Return _ImageResult
		End Get
	End Property

	Sub New(poRect As Rectangle)

		_ImageFrame = poRect
		_IsClick = False

	End Sub

	Sub New()
		' Field initializers run before this body, so the default frame is 100x100 at (10,10).
		_ImageFrame = New Rectangle(10, 10, _FrameSize.Width, _FrameSize.Height)
		_IsClick = False
	End Sub

	Private Sub Draw(poGraphics As System.Drawing.Graphics)
		Using lPen As New Pen(_FrameColor)
		poGraphics.DrawRectangle(lPen, _ImageFrame)
		' Draws every enum member, Inside and None included; Inside just draws the frame outline
		' again.
		For Each item As PosSizableRect In [Enum].GetValues(GetType(PosSizableRect))
			poGraphics.DrawRectangle(lPen, GetRect(item))
		Next
		End Using
	End Sub

	Private Sub SetBitmapFile(pcFilename As String)
		_Bmp = New Bitmap(pcFilename)
	End Sub
	Private Sub SetBitmap(poBmp As System.Drawing.Bitmap)
		_Bmp = poBmp
	End Sub

	''' <summary>
	''' Draw over picturebox
	''' </summary>
	Public Sub SetPictureBox(poPictureBox As System.Windows.Forms.PictureBox)
		_PictureBox = poPictureBox

		' Each call adds another set of handlers, so call it once per PictureBox.
		AddHandler _PictureBox.MouseDown, AddressOf PictureBox_MouseDown
		AddHandler _PictureBox.MouseUp, AddressOf PictureBox_MouseUp
		AddHandler _PictureBox.MouseMove, AddressOf PictureBox_MouseMove
		AddHandler _PictureBox.Paint, AddressOf PictureBox_Paint

	End Sub

	Public Sub R_GenerateImage()
		' An empty frame skips the copy and leaves the previous R_ImageResult in place.
		If _ImageFrame.Width > 0 AndAlso _ImageFrame.Height > 0 Then
			Dim lBmp As Bitmap = New Bitmap(_ImageFrame.Width, _ImageFrame.Height)

			Using lg As Graphics = Graphics.FromImage(lBmp)
				' The frame is used as the source rectangle in image pixels. It matches the
				' visible area only when the image is shown unscaled from the box's top-left
				' corner.
				lg.DrawImage(_PictureBox.Image, New Rectangle(0, 0, _ImageFrame.Width, _ImageFrame.Height), _ImageFrame, GraphicsUnit.Pixel)
			End Using
			_ImageResult = lBmp
		End If
	End Sub

	#Region "Event Method"
	Private Sub PictureBox_MouseDown(sender As Object, e As MouseEventArgs)
		_IsClick = True
		_NodeSelected = PosSizableRect.None
		' The handle hit test has to happen before the move starts, because MouseMove chooses its
		' action from this value.
		_NodeSelected = GetNodeSelectable(e.Location)

		If _ImageFrame.Contains(New Point(e.X, e.Y)) Then
			_Move = True
		End If
		' Baseline for the first MouseMove delta.
		_OldX = e.X
		_OldY = e.Y
	End Sub

	Private Sub PictureBox_MouseUp(sender As Object, e As MouseEventArgs)
		_IsClick = False
		_Move = False
	End Sub

	Private Sub PictureBox_MouseMove(sender As Object, e As MouseEventArgs)
		ChangeCursor(e.Location)
		If _IsClick = True Then
			' Kept so a step that would shrink the frame below 5 pixels can be undone completely.
			Dim lastImageframe As Rectangle = _ImageFrame

			Select Case _NodeSelected
				Case PosSizableRect.LeftUp
					' The opposite corner stays fixed. For example, frame (10,10,100,100) with a
					' move of (+4,+3) becomes (14,13,96,97).
					_ImageFrame.X += e.X - _OldX
					_ImageFrame.Width -= e.X - _OldX
					_ImageFrame.Y += e.Y - _OldY
					_ImageFrame.Height -= e.Y - _OldY
					Exit Select
				Case PosSizableRect.LeftMiddle
					_ImageFrame.X += e.X - _OldX
					_ImageFrame.Width -= e.X - _OldX
					Exit Select
				Case PosSizableRect.LeftBottom
					_ImageFrame.Width -= e.X - _OldX
					_ImageFrame.X += e.X - _OldX
					_ImageFrame.Height += e.Y - _OldY
					Exit Select
				Case PosSizableRect.BottomMiddle
					_ImageFrame.Height += e.Y - _OldY
					Exit Select
				Case PosSizableRect.RightUp
					_ImageFrame.Width += e.X - _OldX
					_ImageFrame.Y += e.Y - _OldY
					_ImageFrame.Height -= e.Y - _OldY
					Exit Select
				Case PosSizableRect.RightBottom
					_ImageFrame.Width += e.X - _OldX
					_ImageFrame.Height += e.Y - _OldY
					Exit Select
				Case PosSizableRect.RightMiddle
					_ImageFrame.Width += e.X - _OldX
					Exit Select
				Case PosSizableRect.UpMiddle
					_ImageFrame.Y += e.Y - _OldY
					_ImageFrame.Height -= e.Y - _OldY

					Exit Select
				' Covers Inside and None. The whole frame moves only when the press started inside
				' it.
				Case Else
					If _Move = True Then
						_ImageFrame.X = _ImageFrame.X + e.X - _OldX
						_ImageFrame.Y = _ImageFrame.Y + e.Y - _OldY
					End If

			End Select
			' Updating after every event keeps each delta relative to the previous position.
			_OldX = e.X
			_OldY = e.Y
			' Rejecting the whole step, rather than clamping it, keeps the edges from crossing
			' over.
			If _ImageFrame.Width < 5 OrElse _ImageFrame.Height < 5 Then
				_ImageFrame = lastImageframe
			End If
			ValidateRectInsideArea()
			_PictureBox.Invalidate()
		End If
	End Sub

	Private Sub PictureBox_Paint(sender As Object, e As PaintEventArgs)
			Try
				Draw(e.Graphics)
			Catch ex As Exception
			End Try
	End Sub

	Private Sub ValidateRectInsideArea()

		' Only X is reset, so dragging the left side past 0 leaves the width unchanged. For
		' example, X=-3, W=103 becomes X=0, W=103.
		If _ImageFrame.X < 0 Then
			_ImageFrame.X = 0
		End If

		If _ImageFrame.Y < 0 Then
			_ImageFrame.Y = 0
		End If

		If _ImageFrame.Width <= 0 Then
			_ImageFrame.Width = 1
		End If

		If _ImageFrame.Height <= 0 Then
			_ImageFrame.Height = 1
		End If

		' With a box width of 300, X=250 and W=60 becomes W=49, which keeps the right edge one
		' pixel inside the box.
		If _ImageFrame.X + _ImageFrame.Width > _PictureBox.Width Then
			_ImageFrame.Width = _PictureBox.Width - _ImageFrame.X - 1

			If _AllowDeformingDuringMovement = False Then
				_IsClick = False
			End If
		End If
		If _ImageFrame.Y + _ImageFrame.Height > _PictureBox.Height Then
			_ImageFrame.Height = _PictureBox.Height - _ImageFrame.Y - 1

			If _AllowDeformingDuringMovement = False Then
				_IsClick = False
			End If
		End If
	End Sub
	#End Region

	#Region "Frame Resize"
	Private Sub ChangeCursor(poPoint As Point)
		' Called on every MouseMove, whether or not a button is pressed, so the cursor shows what
		' a click there would grab.
		_PictureBox.Cursor = GetCursor(GetNodeSelectable(poPoint))
	End Sub

	Private Function GetNodeSelectable(poPoint As Point) As PosSizableRect
		For Each item As PosSizableRect In [Enum].GetValues(GetType(PosSizableRect))
			If GetRect(item).Contains(poPoint) Then
				Return item
			End If
		Next
		Return PosSizableRect.None
	End Function

	Private Function GetCursor(poPosSizableRect As PosSizableRect) As Cursor
		Select Case poPosSizableRect
			Case PosSizableRect.LeftUp
				Return Cursors.SizeNWSE
			Case PosSizableRect.LeftMiddle
				Return Cursors.SizeWE
			Case PosSizableRect.LeftBottom
				Return Cursors.SizeNESW
			Case PosSizableRect.BottomMiddle
				Return Cursors.SizeNS
			Case PosSizableRect.RightUp
				Return Cursors.SizeNESW
			Case PosSizableRect.RightBottom
				Return Cursors.SizeNWSE
			Case PosSizableRect.RightMiddle
				Return Cursors.SizeWE
			Case PosSizableRect.UpMiddle
				Return Cursors.SizeNS
			Case PosSizableRect.Inside
				Return Cursors.Hand

			Case Else
				Return Cursors.Default
		End Select
	End Function

	Private Function GetRect(poPosSizableRect As PosSizableRect) As Rectangle
		Select Case poPosSizableRect
			Case PosSizableRect.LeftUp
				Return CreateRectSizableNode(_ImageFrame.X, _ImageFrame.Y)
			Case PosSizableRect.LeftMiddle
				' CInt rounds halves to even. For example, Y=10 and Height=101 give 60.5, which
				' becomes 60.
				Return CreateRectSizableNode(_ImageFrame.X, CInt(_ImageFrame.Y + _ImageFrame.Height / 2))
			Case PosSizableRect.LeftBottom
				Return CreateRectSizableNode(_ImageFrame.X, _ImageFrame.Y + _ImageFrame.Height)
			Case PosSizableRect.BottomMiddle
				Return CreateRectSizableNode(CInt(_ImageFrame.X + _ImageFrame.Width / 2), _ImageFrame.Y + _ImageFrame.Height)
			Case PosSizableRect.RightUp
				Return CreateRectSizableNode(_ImageFrame.X + _ImageFrame.Width, _ImageFrame.Y)
			Case PosSizableRect.RightBottom
				Return CreateRectSizableNode(_ImageFrame.X + _ImageFrame.Width, _ImageFrame.Y + _ImageFrame.Height)
			Case PosSizableRect.RightMiddle
				Return CreateRectSizableNode(_ImageFrame.X + _ImageFrame.Width, CInt(_ImageFrame.Y + _ImageFrame.Height / 2))
			Case PosSizableRect.UpMiddle
				Return CreateRectSizableNode(CInt(_ImageFrame.X + _ImageFrame.Width / 2), _ImageFrame.Y)
			Case PosSizableRect.Inside
				Return _ImageFrame
			Case Else
				' Nothing becomes an empty Rectangle, whose Contains is always False.
				Return Nothing
		End Select
	End Function

	Private Function CreateRectSizableNode(piX As Integer, piY As Integer) As Rectangle
		' The square is centred on the point. With size 5 and piX=10, 7.5 rounds to 8, so the
		' handle spans x 8 to 12.
		Return New Rectangle(CInt(piX - _SizeNodeRect / 2), CInt(piY - _SizeNodeRect / 2), _SizeNodeRect, _SizeNodeRect)
	End Function
	#End Region

End Class
