' Stand-in for SplitButton.SplitButton, a third-party WinForms button which is not served by any
' package registry this project can reach. It holds only the members this program calls: a button
' whose right-hand part opens its ContextMenuStrip as a drop-down, and which shows one of five
' images for its state.
Namespace SplitButton

    ''' <summary>
    ''' A button split in two: a click on the main part is an ordinary Click; a click on the arrow at
    ''' the right opens the button's ContextMenuStrip under it. The shown image follows the state:
    ''' DisabledImage, ClickedImage, HoverImage, FocusedImage or NormalImage, each falling back to
    ''' NormalImage when not set.
    ''' </summary>
    Public Class SplitButton
        Inherits Button

        Private Const SplitWidth As Integer = 18

        Private _normalImage As Image
        Private _hoverImage As Image
        Private _clickedImage As Image
        Private _focusedImage As Image
        Private _disabledImage As Image
        Private _hovering As Boolean
        Private _pressed As Boolean
        Private _swallowClick As Boolean

        Public Sub New()
            Padding = New Padding(0, 0, SplitWidth, 0)
        End Sub

        ''' <summary>The image shown when no other state applies.</summary>
        Public Property NormalImage As Image
            Get
                Return _normalImage
            End Get
            Set(value As Image)
                _normalImage = value
                UpdateImage()
            End Set
        End Property

        ''' <summary>The image shown while the mouse is over the button.</summary>
        Public Property HoverImage As Image
            Get
                Return _hoverImage
            End Get
            Set(value As Image)
                _hoverImage = value
                UpdateImage()
            End Set
        End Property

        ''' <summary>The image shown while the button is pressed.</summary>
        Public Property ClickedImage As Image
            Get
                Return _clickedImage
            End Get
            Set(value As Image)
                _clickedImage = value
                UpdateImage()
            End Set
        End Property

        ''' <summary>The image shown while the button has the focus.</summary>
        Public Property FocusedImage As Image
            Get
                Return _focusedImage
            End Get
            Set(value As Image)
                _focusedImage = value
                UpdateImage()
            End Set
        End Property

        ''' <summary>The image shown while the button is disabled.</summary>
        Public Property DisabledImage As Image
            Get
                Return _disabledImage
            End Get
            Set(value As Image)
                _disabledImage = value
                UpdateImage()
            End Set
        End Property

        Private Function StateImage() As Image
            Dim chosen As Image
            If Not Enabled Then
                chosen = _disabledImage
            ElseIf _pressed Then
                chosen = _clickedImage
            ElseIf _hovering Then
                chosen = _hoverImage
            ElseIf Focused Then
                chosen = _focusedImage
            Else
                chosen = _normalImage
            End If
            Return If(chosen, _normalImage)
        End Function

        Private Sub UpdateImage()
            Dim wanted = StateImage()
            ' Images given by ImageKey/ImageList are kept while none of the five is set.
            If wanted Is Nothing AndAlso _normalImage Is Nothing AndAlso _hoverImage Is Nothing AndAlso
               _clickedImage Is Nothing AndAlso _focusedImage Is Nothing AndAlso _disabledImage Is Nothing Then Return
            If Not Object.ReferenceEquals(Image, wanted) Then Image = wanted
        End Sub

        Private Function SplitRectangle() As Rectangle
            Return New Rectangle(Width - SplitWidth, 0, SplitWidth, Height)
        End Function

        Private Sub ShowSplitMenu()
            If ContextMenuStrip Is Nothing Then Return
            ContextMenuStrip.Show(Me, New Point(0, Height), ToolStripDropDownDirection.BelowRight)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If e.Button = MouseButtons.Left AndAlso ContextMenuStrip IsNot Nothing AndAlso SplitRectangle().Contains(e.Location) Then
                _swallowClick = True
                If CanFocus Then Focus()
                ShowSplitMenu()
                Return
            End If
            _swallowClick = False
            If e.Button = MouseButtons.Left Then _pressed = True : UpdateImage()
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If _pressed Then _pressed = False : UpdateImage()
            If _swallowClick Then
                ' The press opened the menu: it is not a Click.
                _swallowClick = False
                Return
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If (e.Alt AndAlso e.KeyCode = Keys.Down) OrElse e.KeyCode = Keys.F4 Then
                e.Handled = True
                ShowSplitMenu()
                Return
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnMouseEnter(e As EventArgs)
            _hovering = True
            UpdateImage()
            MyBase.OnMouseEnter(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            _hovering = False
            _pressed = False
            UpdateImage()
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            UpdateImage()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            UpdateImage()
        End Sub

        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e)
            UpdateImage()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim r = SplitRectangle()
            Dim color = If(Enabled, ForeColor, SystemColors.GrayText)
            Using pen As New Pen(SystemColors.ControlDark)
                e.Graphics.DrawLine(pen, r.Left, r.Top + 4, r.Left, r.Bottom - 5)
            End Using
            Dim cx = r.Left + r.Width \ 2
            Dim cy = r.Top + r.Height \ 2
            Dim arrow = {New Point(cx - 4, cy - 2), New Point(cx + 5, cy - 2), New Point(cx, cy + 3)}
            Using brush As New SolidBrush(color)
                e.Graphics.FillPolygon(brush, arrow)
            End Using
        End Sub
    End Class

End Namespace
