' Stand-in for FontAwesome.Sharp's IconButton, a third-party WinForms button which is not served by
' any package registry this project can reach. It holds only the members this program calls: the
' icon properties the designer files set, and the enums they name. The icon itself is a blank
' placeholder of IconSize pixels, so that ImageAlign and TextImageRelation lay the button out as
' they would with an icon.
Namespace FontAwesome.Sharp

    ''' <summary>The icons the program names. 0 (no named member) means no icon.</summary>
    Public Enum IconChar
        Filter = 1
        FileExcel = 2
        RedoAlt = 3
        TrashAlt = 4
    End Enum

    ''' <summary>The icon font to draw from.</summary>
    Public Enum IconFont
        Auto = 0
    End Enum

    ''' <summary>A button showing an icon (here a blank placeholder of IconSize pixels) beside its text.</summary>
    Public Class IconButton
        Inherits Button

        Private _iconChar As IconChar
        Private _iconColor As Color = SystemColors.ControlText
        Private _iconFont As IconFont = IconFont.Auto
        Private _iconSize As Integer = 48
        Private _placeholder As Bitmap

        Public Property IconChar As IconChar
            Get
                Return _iconChar
            End Get
            Set(value As IconChar)
                _iconChar = value
                UpdatePlaceholder()
            End Set
        End Property

        Public Property IconColor As Color
            Get
                Return _iconColor
            End Get
            Set(value As Color)
                _iconColor = value
                Invalidate()
            End Set
        End Property

        Public Property IconFont As IconFont
            Get
                Return _iconFont
            End Get
            Set(value As IconFont)
                _iconFont = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The icon's width and height in pixels.</summary>
        Public Property IconSize As Integer
            Get
                Return _iconSize
            End Get
            Set(value As Integer)
                If value < 0 Then Throw New ArgumentOutOfRangeException(NameOf(value), "IconSize cannot be negative.")
                _iconSize = value
                UpdatePlaceholder()
            End Set
        End Property

        ''' <summary>Puts a blank (transparent) image of IconSize pixels in Image, or none without an icon.</summary>
        Private Sub UpdatePlaceholder()
            Dim old = _placeholder
            If _iconChar = 0 OrElse _iconSize = 0 Then
                _placeholder = Nothing
            Else
                _placeholder = New Bitmap(_iconSize, _iconSize)
                Using g = Graphics.FromImage(_placeholder)
                    g.Clear(Color.Transparent)
                End Using
            End If
            ' An image the caller set itself is left alone.
            If Image Is Nothing OrElse Object.ReferenceEquals(Image, old) Then Image = _placeholder
            If old IsNot Nothing Then old.Dispose()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _placeholder IsNot Nothing Then
                If Object.ReferenceEquals(Image, _placeholder) Then Image = Nothing
                _placeholder.Dispose()
                _placeholder = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
