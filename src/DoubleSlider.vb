''' <summary>
''' Draws its own track and two handles: OnPaint places LeftValue and RightValue through ValueToX, a
''' mouse press picks the nearer handle, each mouse move turns X back into a value with XToValue,
''' stores it in that handle's property, repaints and raises SliderChanged with both values, and
''' releasing the button ends the drag.
''' </summary>
Public Enum SelectedSlider
    Left
    Right
End Enum

Public Class DoubleSliderEventArgs
    Inherits EventArgs
    Public Slider As SelectedSlider
    Public Left As Integer
    Public Right As Integer
End Class

''' <summary>
''' A track with two handles, at LeftValue and RightValue between Minimum and Maximum. Dragging a
''' handle moves its value and raises SliderChanged.
''' </summary>
Public Class DoubleSlider
    Inherits System.Windows.Forms.UserControl

    Public Property Minimum As Integer
    Public Property Maximum As Integer = 100
    Public Property LeftValue As Integer
    Public Property RightValue As Integer

    Private mDragging As Boolean
    Private mDragSlider As SelectedSlider
    Private Const mHandleWidth As Integer = 6

    Event SliderChanged(ByVal sender As Object, ByVal e As DoubleSliderEventArgs)

    Sub New()
        MyBase.New()
        ' ResizeRedraw repaints on every size change, which is needed because the handle positions
        ' scale with Width; DoubleBuffer keeps the repaints during a drag from flickering.
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.DoubleBuffer, True)
    End Sub

    ''' <summary>
    ''' Gives the handle's left edge and spreads the range over Width less one handle, so the top
    ''' value still fits: with Width 106 and a range of 0 to 100, value 50 gives x 50 and value 100
    ''' gives x 100, a handle covering 100 to 106. Maximum must be above Minimum.
    ''' </summary>
    Private Function ValueToX(ByVal Value As Integer) As Integer
        Return CInt((Value - Minimum) * (Width - mHandleWidth) / (Maximum - Minimum))
    End Function

    ''' <summary>
    ''' Undoes ValueToX, measuring from the handle's middle and clamping to the range: with the same
    ''' sizes, X 53 gives 50, and X 0 gives -3, which is clamped to 0.
    ''' </summary>
    Private Function XToValue(ByVal X As Integer) As Integer
        Return Math.Max(Minimum, Math.Min(Maximum, Minimum + CInt((X - mHandleWidth \ 2) * (Maximum - Minimum) / (Width - mHandleWidth))))
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim Middle As Integer = Height \ 2
        '
        MyBase.OnPaint(e)
        e.Graphics.DrawLine(Pens.Gray, mHandleWidth \ 2, Middle, Width - mHandleWidth \ 2, Middle)
        e.Graphics.FillRectangle(Brushes.Green, ValueToX(LeftValue), 0, mHandleWidth, Height - 1)
        e.Graphics.FillRectangle(Brushes.Red, ValueToX(RightValue), 0, mHandleWidth, Height - 1)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The handle nearer the mouse is dragged.
        mDragging = True
        ' On a tie, as when both handles sit on the same value, the left handle is taken.
        If Math.Abs(e.X - ValueToX(LeftValue)) <= Math.Abs(e.X - ValueToX(RightValue)) Then
            mDragSlider = SelectedSlider.Left
        Else
            mDragSlider = SelectedSlider.Right
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        Dim Value As Integer
        Dim Args As DoubleSliderEventArgs
        '
        MyBase.OnMouseMove(e)
        If Not mDragging Then Exit Sub
        Value = XToValue(e.X)
        If mDragSlider = SelectedSlider.Left Then
            ' A move that leaves the value unchanged returns before the repaint, so SliderChanged
            ' fires only on a real change.
            If Value = LeftValue Then Exit Sub
            LeftValue = Value
        Else
            If Value = RightValue Then Exit Sub
            RightValue = Value
        End If
        Invalidate()
        Args = New DoubleSliderEventArgs
        Args.Slider = mDragSlider
        Args.Left = LeftValue
        Args.Right = RightValue
        RaiseEvent SliderChanged(Me, Args)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        mDragging = False
        MyBase.OnMouseUp(e)
    End Sub
End Class
