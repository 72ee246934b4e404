' Stand-in for the third-party control PresentationControls.CheckBoxComboBox: a small working WinForms combo whose
' drop-down shows a check box for each item. Text is the checked items joined by ", ".
Namespace PresentationControls

    Public Class CheckBoxComboBox
        Inherits ComboBox
        Implements IMessageFilter

        ''' <summary>
        ''' Raised with the CheckBoxComboBoxItem as sender whenever an item's Checked changes, also when code sets it.
        ''' </summary>
        Public Event CheckBoxCheckedChanged As EventHandler

        Public Property CheckBoxProperties As New CheckBoxProperties
        Public Property DisplayMemberSingleItem As String

        Private ReadOnly _checkBoxItems As New CheckBoxComboBoxItemList
        ''' <summary>
        ''' A Text set by code; it reads back until a box changes.
        ''' </summary>
        Private _setText As String
        Private ReadOnly _list As New CheckedListBox With {.CheckOnClick = True, .IntegralHeight = False, .BorderStyle = BorderStyle.FixedSingle}
        Private ReadOnly _host As New ToolStripControlHost(_list) With {.AutoSize = False, .Margin = Padding.Empty, .Padding = Padding.Empty, .ControlAlign = ContentAlignment.TopLeft}
        Private ReadOnly _popup As New ToolStripDropDown With {.Padding = Padding.Empty}
        Private _syncing As Boolean

        Public Sub New()
            _popup.Items.Add(_host)
            AddHandler _list.ItemCheck, AddressOf ListItemCheck
            AddHandler _popup.Closed, Sub() Application.RemoveMessageFilter(Me)
        End Sub

        ''' <summary>
        ''' One box for each of Items, in the same order. A box stays with its item while the item keeps its index.
        ''' </summary>
        Public ReadOnly Property CheckBoxItems As CheckBoxComboBoxItemList
            Get
                For i = 0 To Items.Count - 1
                    If i = _checkBoxItems.Count OrElse Not Object.Equals(_checkBoxItems(i).Value, Items(i)) Then
                        _checkBoxItems.Insert(i, New CheckBoxComboBoxItem(Me, Items(i)))
                    End If
                Next
                If _checkBoxItems.Count > Items.Count Then _checkBoxItems.RemoveRange(Items.Count, _checkBoxItems.Count - Items.Count)
                Return _checkBoxItems
            End Get
        End Property

        Public Sub Clear()
            Items.Clear()
            _checkBoxItems.Clear()
            _setText = Nothing
            MyBase.Text = ""
        End Sub

        Public Overrides Property Text As String
            Get
                If Not IsNothing(_setText) Then Return _setText
                Return String.Join(", ", CheckBoxItems.Where(Function(c) c.Checked).Select(Function(c) c.Text))
            End Get
            Set(value As String)
                If value <> Text Then _setText = value
                MyBase.Text = value
            End Set
        End Property

        Friend Sub OnItemCheckedChanged(item As CheckBoxComboBoxItem)
            _setText = Nothing
            MyBase.Text = Text
            If _popup.Visible AndAlso _list.Items.Count = _checkBoxItems.Count Then
                _syncing = True
                For i = 0 To _checkBoxItems.Count - 1
                    _list.SetItemChecked(i, _checkBoxItems(i).Checked)
                Next
                _syncing = False
            End If
            RaiseEvent CheckBoxCheckedChanged(item, EventArgs.Empty)
        End Sub

        ' The combo's own list is closed at once and the boxes are shown instead.
        Protected Overrides Sub OnDropDown(e As EventArgs)
            MyBase.OnDropDown(e)
            BeginInvoke(New MethodInvoker(AddressOf ShowBoxes))
        End Sub

        Private Sub ShowBoxes()
            DroppedDown = False
            _syncing = True
            _list.Items.Clear()
            For Each item In CheckBoxItems
                _list.Items.Add(item.Text, item.Checked)
            Next
            _syncing = False
            _list.Font = Font
            _list.ForeColor = CheckBoxProperties.ForeColor
            _list.BackColor = SystemColors.Window
            _list.Size = New Size(Width, Math.Max(1, Math.Min(_list.Items.Count, MaxDropDownItems)) * _list.ItemHeight + 4)
            _host.Size = _list.Size
            Application.AddMessageFilter(Me)
            _popup.Show(Me, New Point(0, Height))
        End Sub

        ' A mouse button pressed outside the boxes closes them; pressed on the combo, it does nothing else.
        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Const WM_LBUTTONDOWN = &H201, WM_RBUTTONDOWN = &H204, WM_NCLBUTTONDOWN = &HA1
            If m.Msg <> WM_LBUTTONDOWN AndAlso m.Msg <> WM_RBUTTONDOWN AndAlso m.Msg <> WM_NCLBUTTONDOWN Then Return False
            If _popup.Bounds.Contains(MousePosition) Then Return False
            _popup.Close()
            Return RectangleToScreen(ClientRectangle).Contains(MousePosition)
        End Function

        Private Sub ListItemCheck(sender As Object, e As ItemCheckEventArgs)
            If _syncing Then Return
            Dim item = CheckBoxItems(e.Index)
            item.Checked = e.NewValue = CheckState.Checked
            e.NewValue = If(item.Checked, CheckState.Checked, CheckState.Unchecked)
        End Sub

        ' The boxes go with the combo when its window closes.
        Protected Overrides Sub OnHandleDestroyed(e As EventArgs)
            _popup.Close()
            MyBase.OnHandleDestroyed(e)
        End Sub

        ' The text shows the checked items, so it is not typed.
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            e.Handled = True
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.Down AndAlso e.Alt Then
                DroppedDown = True
            ElseIf e.KeyCode <> Keys.Tab Then
                e.SuppressKeyPress = True
                e.Handled = True
            End If
        End Sub
    End Class

    Public Class CheckBoxComboBoxItem
        Private ReadOnly _owner As CheckBoxComboBox
        Private _checked As Boolean

        Friend ReadOnly Property Value As Object

        Friend Sub New(owner As CheckBoxComboBox, value As Object)
            _owner = owner
            Me.Value = value
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return _owner.GetItemText(Value)
            End Get
        End Property

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If value = _checked Then Return
                _checked = value
                _owner.OnItemCheckedChanged(Me)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The boxes of a CheckBoxComboBox, by index or by item text.
    ''' </summary>
    Public Class CheckBoxComboBoxItemList
        Inherits List(Of CheckBoxComboBoxItem)

        Default Public Overloads ReadOnly Property Item(text As String) As CheckBoxComboBoxItem
            Get
                Return Me.First(Function(c) c.Text = text)
            End Get
        End Property
    End Class

    Public Class CheckBoxProperties
        Public Property ForeColor As Color = SystemColors.ControlText
    End Class

End Namespace
