' Stand-in for PresentationControls.CheckBoxComboBox and its helper types, a third-party WinForms
' control which is not served by any package registry this project can reach. It holds only the
' members this program calls: a ComboBox whose items are check boxes shown in a drop-down of its
' own, whose Text lists the checked items, and the selection wrappers the program binds it to.
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data

Namespace PresentationControls

    ''' <summary>What a selection wrapper of any item type offers to the combo box.</summary>
    Friend Interface ISelectionWrapper
        Property Selected As Boolean
        ReadOnly Property WrappedItem As Object
    End Interface

    ''' <summary>Reads a named member of an item: a DataRow column, a DataRowView column or a property.</summary>
    Friend NotInheritable Class MemberReader
        Private Sub New()
        End Sub

        Friend Shared Function TryRead(item As Object, member As String, ByRef value As Object) As Boolean
            value = Nothing
            If item Is Nothing OrElse String.IsNullOrEmpty(member) Then Return False
            Dim row = TryCast(item, DataRow)
            If row IsNot Nothing Then
                If row.Table IsNot Nothing AndAlso row.Table.Columns.Contains(member) Then
                    value = row(member)
                    Return True
                End If
                Return False
            End If
            Dim rowView = TryCast(item, DataRowView)
            If rowView IsNot Nothing Then
                If rowView.Row.Table.Columns.Contains(member) Then
                    value = rowView(member)
                    Return True
                End If
                Return False
            End If
            Dim prop = TypeDescriptor.GetProperties(item).Find(member, True)
            If prop Is Nothing Then Return False
            value = prop.GetValue(item)
            Return True
        End Function

        Friend Shared Function AsText(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            Return Convert.ToString(value, Globalization.CultureInfo.CurrentCulture)
        End Function
    End Class

    ''' <summary>One item of a <see cref="ListSelectionWrapper(Of T)"/>: the item and whether it is selected.</summary>
    Public Class ObjectSelectionWrapper(Of T)
        Implements ISelectionWrapper, INotifyPropertyChanged

        Private ReadOnly _item As T
        Private ReadOnly _displayPropertyName As String
        Private _selected As Boolean

        Friend Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Friend Sub New(item As T, displayPropertyName As String)
            _item = item
            _displayPropertyName = displayPropertyName
        End Sub

        ''' <summary>The wrapped item.</summary>
        Public ReadOnly Property Item As T
            Get
                Return _item
            End Get
        End Property

        ''' <summary>Whether the item is selected (checked in a combo box bound to the list).</summary>
        Public Property Selected As Boolean Implements ISelectionWrapper.Selected
            Get
                Return _selected
            End Get
            Set(value As Boolean)
                If _selected = value Then Return
                _selected = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Selected)))
            End Set
        End Property

        Private ReadOnly Property WrappedItem As Object Implements ISelectionWrapper.WrappedItem
            Get
                Return _item
            End Get
        End Property

        ''' <summary>The item's display member when it has one, else the item's own text.</summary>
        Public Overrides Function ToString() As String
            Dim value As Object = Nothing
            If MemberReader.TryRead(_item, _displayPropertyName, value) Then Return MemberReader.AsText(value)
            Return MemberReader.AsText(_item)
        End Function
    End Class

    ''' <summary>
    ''' Wraps each item of a sequence in an <see cref="ObjectSelectionWrapper(Of T)"/>, to be used as
    ''' the DataSource of a <see cref="CheckBoxComboBox"/>.
    ''' </summary>
    Public Class ListSelectionWrapper(Of T)
        Implements IEnumerable(Of ObjectSelectionWrapper(Of T))

        Private ReadOnly _wrappers As New List(Of ObjectSelectionWrapper(Of T))

        ''' <param name="source">The items; each one must be a T.</param>
        ''' <param name="displayPropertyName">The column or property of an item that names it.</param>
        Public Sub New(source As IEnumerable, displayPropertyName As String)
            If source Is Nothing Then Throw New ArgumentNullException(NameOf(source))
            For Each o As Object In source
                _wrappers.Add(New ObjectSelectionWrapper(Of T)(DirectCast(o, T), displayPropertyName))
            Next
        End Sub

        ''' <summary>The wrapper of the given item, or Nothing when the list does not hold it.</summary>
        Public Function FindObjectWithItem(item As T) As ObjectSelectionWrapper(Of T)
            For Each wrapper In _wrappers
                If Object.Equals(wrapper.Item, item) Then Return wrapper
            Next
            Return Nothing
        End Function

        Private Function GetEnumeratorOfT() As IEnumerator(Of ObjectSelectionWrapper(Of T)) Implements IEnumerable(Of ObjectSelectionWrapper(Of T)).GetEnumerator
            Return _wrappers.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _wrappers.GetEnumerator()
        End Function
    End Class

    ''' <summary>How the check boxes of a <see cref="CheckBoxComboBox"/> look.</summary>
    Public Class CheckBoxProperties
        Private _foreColor As Color = SystemColors.ControlText

        Friend Event Changed As EventHandler

        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                If _foreColor = value Then Return
                _foreColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    ''' <summary>A check box standing for one item of a <see cref="CheckBoxComboBox"/>.</summary>
    Public Class CheckBoxComboBoxItem
        Inherits CheckBox

        Private ReadOnly _owner As CheckBoxComboBox
        Private ReadOnly _comboBoxItem As Object

        Friend Sub New(owner As CheckBoxComboBox, comboBoxItem As Object)
            _owner = owner
            _comboBoxItem = comboBoxItem
            AutoSize = False
            AutoCheck = True
            Dim wrapper = TryCast(comboBoxItem, ISelectionWrapper)
            If wrapper IsNot Nothing Then Checked = wrapper.Selected
            Dim notifier = TryCast(comboBoxItem, INotifyPropertyChanged)
            If notifier IsNot Nothing Then AddHandler notifier.PropertyChanged, AddressOf WrapperChanged
        End Sub

        ''' <summary>The entry of the combo box's Items (or of its DataSource) that this box stands for.</summary>
        Public ReadOnly Property ComboBoxItem As Object
            Get
                Return _comboBoxItem
            End Get
        End Property

        Private Sub WrapperChanged(sender As Object, e As PropertyChangedEventArgs)
            Dim wrapper = TryCast(_comboBoxItem, ISelectionWrapper)
            If wrapper IsNot Nothing AndAlso Checked <> wrapper.Selected Then Checked = wrapper.Selected
        End Sub

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            Dim wrapper = TryCast(_comboBoxItem, ISelectionWrapper)
            If wrapper IsNot Nothing Then wrapper.Selected = Checked
            MyBase.OnCheckedChanged(e)
            _owner.OnItemCheckedChanged(Me)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                Dim notifier = TryCast(_comboBoxItem, INotifyPropertyChanged)
                If notifier IsNot Nothing Then RemoveHandler notifier.PropertyChanged, AddressOf WrapperChanged
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>The check boxes of a <see cref="CheckBoxComboBox"/>, one for each of its items, in order.</summary>
    Public Class CheckBoxComboBoxItemList
        Implements IEnumerable(Of CheckBoxComboBoxItem)

        Private ReadOnly _owner As CheckBoxComboBox
        Friend ReadOnly List As New List(Of CheckBoxComboBoxItem)

        Friend Sub New(owner As CheckBoxComboBox)
            _owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                _owner.SyncItems()
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As CheckBoxComboBoxItem
            Get
                _owner.SyncItems()
                Return List(index)
            End Get
        End Property

        ''' <summary>The check box whose text (or, failing that, whose Name) is the given one.</summary>
        ''' <exception cref="KeyNotFoundException">No check box has that text or name.</exception>
        Default Public ReadOnly Property Item(name As String) As CheckBoxComboBoxItem
            Get
                _owner.SyncItems()
                For Each box In List
                    If String.Equals(box.Text, name, StringComparison.Ordinal) Then Return box
                Next
                For Each box In List
                    If String.Equals(_owner.SingleItemText(box), name, StringComparison.Ordinal) Then Return box
                Next
                For Each box In List
                    If String.Equals(box.Name, name, StringComparison.Ordinal) Then Return box
                Next
                Throw New KeyNotFoundException("The combo box has no item named '" & name & "'.")
            End Get
        End Property

        ''' <summary>The position of the check box in the list, or -1.</summary>
        Public Function IndexOf(item As CheckBox) As Integer
            _owner.SyncItems()
            Dim box = TryCast(item, CheckBoxComboBoxItem)
            If box Is Nothing Then Return -1
            Return List.IndexOf(box)
        End Function

        Private Function GetEnumeratorOfT() As IEnumerator(Of CheckBoxComboBoxItem) Implements IEnumerable(Of CheckBoxComboBoxItem).GetEnumerator
            _owner.SyncItems()
            Return New List(Of CheckBoxComboBoxItem)(List).GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumeratorOfT()
        End Function
    End Class

    ''' <summary>
    ''' A combo box whose items are check boxes. Its drop-down shows one check box per item; its
    ''' Text is the checked items' texts joined with ", ".
    ''' </summary>
    Public Class CheckBoxComboBox
        Inherits ComboBox

        Private Const Separator As String = ", "
        Private Const WM_LBUTTONDOWN As Integer = &H201
        Private Const WM_LBUTTONDBLCLK As Integer = &H203
        Private Const WM_MOUSEWHEEL As Integer = &H20A

        Private ReadOnly _checkBoxItems As CheckBoxComboBoxItemList
        Private ReadOnly _panel As Panel
        Private _popup As ToolStripDropDown
        Private _dataSource As Object
        Private _properties As CheckBoxProperties
        Private _displayMemberSingleItem As String = ""
        Private _quiet As Integer
        Private _lastClosed As DateTime = DateTime.MinValue
        Private ReadOnly _onMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing

        ''' <summary>Raised, with the check box as sender, whenever one of the check boxes changes.</summary>
        Public Event CheckBoxCheckedChanged As EventHandler

        Public Sub New()
            _checkBoxItems = New CheckBoxComboBoxItemList(Me)
            _panel = New Panel With {.AutoScroll = True, .BackColor = SystemColors.Window, .Margin = Padding.Empty}
            _properties = New CheckBoxProperties()
            AddHandler _properties.Changed, AddressOf PropertiesChanged
            DropDownStyle = ComboBoxStyle.DropDownList
            DrawMode = DrawMode.OwnerDrawFixed
        End Sub

        ''' <summary>One check box for each item, in the order of Items.</summary>
        Public ReadOnly Property CheckBoxItems As CheckBoxComboBoxItemList
            Get
                Return _checkBoxItems
            End Get
        End Property

        ''' <summary>How the check boxes look; applied to every check box.</summary>
        Public Property CheckBoxProperties As CheckBoxProperties
            Get
                Return _properties
            End Get
            Set(value As CheckBoxProperties)
                If value Is Nothing Then value = New CheckBoxProperties()
                RemoveHandler _properties.Changed, AddressOf PropertiesChanged
                _properties = value
                AddHandler _properties.Changed, AddressOf PropertiesChanged
                PropertiesChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' The column or property of an item shown for it in Text; when empty, or when the item has
        ''' no such member, the item's own text is shown.
        ''' </summary>
        Public Property DisplayMemberSingleItem As String
            Get
                Return _displayMemberSingleItem
            End Get
            Set(value As String)
                _displayMemberSingleItem = If(value, "")
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The items: any sequence, usually a <see cref="ListSelectionWrapper(Of T)"/>. Setting it
        ''' replaces Items with its elements, and each check box follows its wrapper's Selected.
        ''' </summary>
        Public Shadows Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                _quiet += 1
                Try
                    BeginUpdate()
                    Try
                        Items.Clear()
                        Dim source As IEnumerable
                        Dim listSource = TryCast(value, IListSource)
                        If listSource IsNot Nothing Then
                            source = listSource.GetList()
                        Else
                            source = TryCast(value, IEnumerable)
                        End If
                        If source IsNot Nothing AndAlso Not TypeOf value Is String Then
                            For Each o As Object In source
                                Items.Add(o)
                            Next
                        End If
                    Finally
                        EndUpdate()
                    End Try
                    SyncItems()
                Finally
                    _quiet -= 1
                End Try
                Invalidate()
            End Set
        End Property

        ''' <summary>The checked items' texts joined with ", ". Setting it checks exactly the items named in it.</summary>
        Public Overrides Property Text As String
            Get
                If _checkBoxItems Is Nothing Then Return MyBase.Text
                Dim parts As New List(Of String)
                For Each box In _checkBoxItems
                    If box.Checked Then parts.Add(SingleItemText(box))
                Next
                Return String.Join(Separator, parts)
            End Get
            Set(value As String)
                If _checkBoxItems Is Nothing OrElse _quiet > 0 Then Return
                Dim names As New HashSet(Of String)(StringComparer.Ordinal)
                For Each part In If(value, "").Split(","c)
                    If part.Trim().Length > 0 Then names.Add(part.Trim())
                Next
                For Each box In _checkBoxItems
                    box.Checked = names.Contains(SingleItemText(box)) OrElse names.Contains(box.Text)
                Next
                Invalidate()
            End Set
        End Property

        ''' <summary>Unchecks every check box.</summary>
        Public Sub ClearSelection()
            For Each box In _checkBoxItems
                box.Checked = False
            Next
        End Sub

        ' ---- items ----

        ''' <summary>Text of one item, as shown in its check box.</summary>
        Private Function ItemText(item As Object) As String
            Dim value As Object = Nothing
            If MemberReader.TryRead(item, DisplayMember, value) Then Return MemberReader.AsText(value)
            Return MemberReader.AsText(item)
        End Function

        ''' <summary>Text of one checked item, as listed in Text.</summary>
        Friend Function SingleItemText(box As CheckBoxComboBoxItem) As String
            Dim value As Object = Nothing
            If _displayMemberSingleItem.Length > 0 Then
                Dim wrapper = TryCast(box.ComboBoxItem, ISelectionWrapper)
                If wrapper IsNot Nothing AndAlso MemberReader.TryRead(wrapper.WrappedItem, _displayMemberSingleItem, value) Then
                    Return MemberReader.AsText(value)
                End If
                If MemberReader.TryRead(box.ComboBoxItem, _displayMemberSingleItem, value) Then Return MemberReader.AsText(value)
            End If
            Return box.Text
        End Function

        ''' <summary>Makes the check boxes match Items, keeping the boxes of items still there.</summary>
        Friend Sub SyncItems()
            If _checkBoxItems Is Nothing Then Return
            Dim list = _checkBoxItems.List
            Dim same = list.Count = Items.Count
            If same Then
                For i = 0 To list.Count - 1
                    If Not Object.ReferenceEquals(list(i).ComboBoxItem, Items(i)) Then same = False : Exit For
                Next
            End If
            If same Then
                For i = 0 To list.Count - 1
                    list(i).Text = ItemText(Items(i))
                Next
                Return
            End If

            _quiet += 1
            Try
                Dim old As New List(Of CheckBoxComboBoxItem)(list)
                list.Clear()
                _panel.SuspendLayout()
                _panel.Controls.Clear()
                For Each o As Object In Items
                    Dim box As CheckBoxComboBoxItem = Nothing
                    For Each candidate In old
                        If Object.ReferenceEquals(candidate.ComboBoxItem, o) Then box = candidate : Exit For
                    Next
                    If box IsNot Nothing Then
                        old.Remove(box)
                    Else
                        box = New CheckBoxComboBoxItem(Me, o)
                    End If
                    box.Text = ItemText(o)
                    box.ForeColor = _properties.ForeColor
                    list.Add(box)
                    _panel.Controls.Add(box)
                Next
                For Each gone In old
                    gone.Dispose()
                Next
                LayoutBoxes()
                _panel.ResumeLayout()
            Finally
                _quiet -= 1
            End Try
            Invalidate()
        End Sub

        Friend Sub OnItemCheckedChanged(box As CheckBoxComboBoxItem)
            Invalidate()
            If _quiet = 0 Then
                RaiseEvent CheckBoxCheckedChanged(box, EventArgs.Empty)
                ' Text lists the checked items, so it has changed too.
                OnTextChanged(EventArgs.Empty)
            End If
        End Sub

        Private Sub PropertiesChanged(sender As Object, e As EventArgs)
            For Each box In _checkBoxItems.List
                box.ForeColor = _properties.ForeColor
            Next
        End Sub

        ' ---- drop-down ----

        Private Function RowHeight() As Integer
            Return Math.Max(ItemHeight, Font.Height) + 6
        End Function

        Private Sub LayoutBoxes()
            Dim h = RowHeight()
            Dim w = Math.Max(Width, DropDownWidth) - 2
            Dim visibleRows = Math.Max(1, Math.Min(_checkBoxItems.List.Count, MaxDropDownItems))
            If _checkBoxItems.List.Count > visibleRows Then w -= SystemInformation.VerticalScrollBarWidth
            For i = 0 To _checkBoxItems.List.Count - 1
                Dim box = _checkBoxItems.List(i)
                box.Font = Font
                box.Bounds = New Rectangle(2, i * h, Math.Max(20, w - 4), h)
            Next
            _panel.Size = New Size(Math.Max(Width, DropDownWidth) - 2, visibleRows * h + 2)
        End Sub

        Private Sub ShowPopup()
            SyncItems()
            If _popup Is Nothing Then
                _popup = New ToolStripDropDown With {.AutoClose = True, .Padding = Padding.Empty, .DropShadowEnabled = False}
                Dim host As New ToolStripControlHost(_panel) With {.AutoSize = False, .Margin = Padding.Empty, .Padding = Padding.Empty}
                _popup.Items.Add(host)
                AddHandler _popup.Closed, AddressOf PopupClosed
            End If
            LayoutBoxes()
            Dim host0 = _popup.Items(0)
            host0.Size = _panel.Size
            _popup.Size = New Size(_panel.Width + 2, _panel.Height + 2)
            _popup.Show(Me, New Point(0, Height))
            _panel.Focus()
        End Sub

        Private Sub PopupClosed(sender As Object, e As ToolStripDropDownClosedEventArgs)
            _lastClosed = DateTime.UtcNow
            Invalidate()
            OnDropDownClosed(EventArgs.Empty)
        End Sub

        Private Sub TogglePopup()
            If _popup IsNot Nothing AndAlso _popup.Visible Then
                _popup.Close()
            ElseIf (DateTime.UtcNow - _lastClosed).TotalMilliseconds > 200 Then
                ' A click on the combo box that closed the drop-down must not open it again at once.
                ShowPopup()
            End If
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            Select Case m.Msg
                Case WM_LBUTTONDOWN, WM_LBUTTONDBLCLK
                    ' The native list is never shown: a click opens the check boxes instead.
                    If Enabled Then
                        If CanFocus Then Focus()
                        TogglePopup()
                    End If
                    Return
                Case WM_MOUSEWHEEL
                    Return
            End Select
            MyBase.WndProc(m)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            Dim opens = e.KeyCode = Keys.F4 OrElse e.KeyCode = Keys.Space OrElse
                        (e.Alt AndAlso (e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Up))
            If opens Then
                e.Handled = True
                TogglePopup()
                Return
            End If
            Select Case e.KeyCode
                Case Keys.Up, Keys.Down, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End
                    ' No item is ever "selected": the keys that would select one do nothing.
                    e.Handled = True
                    Return
            End Select
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnDropDown(e As EventArgs)
            MyBase.OnDropDown(e)
            If DroppedDown AndAlso IsHandleCreated Then
                BeginInvoke(New MethodInvoker(Sub()
                                                  DroppedDown = False
                                                  ShowPopup()
                                              End Sub))
            End If
        End Sub

        ' ---- painting the text area ----

        Private Function TextArea() As Rectangle
            Dim r = ClientRectangle
            Dim button = SystemInformation.VerticalScrollBarWidth
            Return New Rectangle(r.X + 3, r.Y + 3, Math.Max(0, r.Width - button - 6), Math.Max(0, r.Height - 6))
        End Function

        Private Sub DrawSummary(g As Graphics, bounds As Rectangle, fore As Color, back As Color)
            Using brush As New SolidBrush(back)
                g.FillRectangle(brush, bounds)
            End Using
            TextRenderer.DrawText(g, Text, Font, bounds, fore,
                                  TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or
                                  TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix)
        End Sub

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            If e.Index < 0 OrElse (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit Then
                DrawSummary(e.Graphics, e.Bounds, If(Enabled, ForeColor, SystemColors.GrayText), If(Enabled, BackColor, SystemColors.Control))
            Else
                e.DrawBackground()
                TextRenderer.DrawText(e.Graphics, ItemText(Items(e.Index)), Font, e.Bounds, e.ForeColor,
                                      TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix)
            End If
            MyBase.OnDrawItem(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' Mono paints the combo box itself and draws no item while none is selected, so the
            ' summary is drawn here; on Windows OnPaint is not called and OnDrawItem draws it.
            If _onMono Then
                DrawSummary(e.Graphics, TextArea(), If(Enabled, ForeColor, SystemColors.GrayText), If(Enabled, BackColor, SystemColors.Control))
            End If
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            If _checkBoxItems IsNot Nothing AndAlso _checkBoxItems.List.Count > 0 Then LayoutBoxes()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                If _popup IsNot Nothing Then _popup.Dispose()
                _panel.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
