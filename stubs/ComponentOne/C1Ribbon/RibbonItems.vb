' Stand-in for the ComponentOne ribbon (C1.Win.C1Ribbon), written from this program's own calls:
' the ribbon items, their collections and the enums the program names.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace C1.Win.C1Ribbon

    ''' <summary>Colour scheme of a ribbon form. The designers cast raw numbers to it, e.g. 7.</summary>
    Public Enum VisualStyle
        Custom = 0
        Office2007Blue = 1
        Office2007Silver = 2
        Office2007Black = 3
        Office2010Blue = 4
        Office2010Silver = 5
        Office2010Black = 6
        Windows7 = 7
    End Enum

    ''' <summary>Where a button puts its image; the default (0) puts it left of the text.</summary>
    Public Enum TextImageRelation
        ImageAboveText = 1
    End Enum

    ''' <summary>Sizes a button may take in its group; the default (0) lets its images decide.</summary>
    Public Enum SupportedGroupSizing
        LargeImageOnly = 1
    End Enum

    ''' <summary>Editing style of a ribbon combo box; the default (0) lets the user type.</summary>
    Public Enum RibbonComboBoxStyle
        DropDownList = 1
    End Enum

    ''' <summary>
    ''' Base of everything a ribbon or status bar shows. A change to a shown property makes the
    ''' control that shows the item lay out and repaint.
    ''' </summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public Class RibbonItem
        Inherits Component

        Private _name As String = ""
        Private _text As String = ""
        Private _enabled As Boolean = True
        Private _visible As Boolean = True
        Private _toolTip As String = ""
        Private _smallImage As Image
        Private _largeImage As Image

        ''' <summary>What shows this item: another item, a C1Ribbon or a C1StatusBar.</summary>
        Friend Parent As Object

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = If(value, "")
            End Set
        End Property

        Public Overridable Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                If If(value, "") <> _text Then
                    _text = If(value, "")
                    NotifyChanged()
                End If
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                If value <> _enabled Then
                    _enabled = value
                    NotifyChanged()
                End If
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If value <> _visible Then
                    _visible = value
                    NotifyChanged()
                End If
            End Set
        End Property

        Public Property Tag As Object

        Public Property ToolTip As String
            Get
                Return _toolTip
            End Get
            Set(value As String)
                _toolTip = If(value, "")
            End Set
        End Property

        Public Property SmallImage As Image
            Get
                Return _smallImage
            End Get
            Set(value As Image)
                _smallImage = value
                NotifyChanged()
            End Set
        End Property

        Public Property LargeImage As Image
            Get
                Return _largeImage
            End Get
            Set(value As Image)
                _largeImage = value
                NotifyChanged()
            End Set
        End Property

        ''' <summary>Tells the owner chain that this item looks different now.</summary>
        Friend Sub NotifyChanged()
            RibbonLayout.OwnerChanged(Parent)
        End Sub

        ''' <summary>Called when an item of one of this item's collections changed.</summary>
        Friend Overridable Sub OnChildChanged()
            NotifyChanged()
        End Sub

        ''' <summary>The items this item holds (groups of a tab, items of a group, ...).</summary>
        Friend Overridable Function ChildItems() As IEnumerable(Of RibbonItem)
            Return Enumerable.Empty(Of RibbonItem)()
        End Function

        ''' <summary>False when this item or anything that holds it is disabled.</summary>
        Friend Function IsEnabledInTree() As Boolean
            Dim owner As Object = Me
            While TypeOf owner Is RibbonItem
                If Not DirectCast(owner, RibbonItem).Enabled Then Return False
                owner = DirectCast(owner, RibbonItem).Parent
            End While
            Return Not TypeOf owner Is Control OrElse DirectCast(owner, Control).Enabled
        End Function

        Friend Overridable Sub OnMouseEnterItem()
        End Sub

        Friend Overridable Sub OnMouseLeaveItem()
        End Sub
    End Class

    ''' <summary>Items kept for an owner (a ribbon, a status bar or an item), which each change tells.</summary>
    Public Class RibbonOwnedCollection(Of T As RibbonItem)
        Inherits Collection(Of T)

        Private ReadOnly _owner As Object

        Friend Sub New(owner As Object)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            item.Parent = _owner
            RibbonLayout.OwnerChanged(_owner)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            RibbonLayout.Release(Me(index), _owner)
            MyBase.SetItem(index, item)
            item.Parent = _owner
            RibbonLayout.OwnerChanged(_owner)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Dim item As T = Me(index)
            MyBase.RemoveItem(index)
            RibbonLayout.Release(item, _owner)
            RibbonLayout.OwnerChanged(_owner)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each item As T In Me
                RibbonLayout.Release(item, _owner)
            Next
            MyBase.ClearItems()
            RibbonLayout.OwnerChanged(_owner)
        End Sub
    End Class

    ''' <summary>Items of a group, menu, tool bar, pane or combo box. Names are looked up as given.</summary>
    Public Class RibbonItemCollection
        Inherits RibbonOwnedCollection(Of RibbonItem)

        Friend Sub New(owner As Object)
            MyBase.New(owner)
        End Sub

        ''' <summary>Adds a button whose Text and Name are the given text.</summary>
        Public Overloads Function Add(text As String) As RibbonItem
            Dim item As New RibbonButton()
            item.Name = text
            item.Text = text
            MyBase.Add(item)
            Return item
        End Function

        Public Overloads Function Contains(name As String) As Boolean
            Return IndexOf(name) >= 0
        End Function

        Public Overloads Function IndexOf(name As String) As Integer
            For i As Integer = 0 To Count - 1
                If String.Equals(Me(i).Name, name) Then Return i
            Next
            Return -1
        End Function

        Default Public Overloads ReadOnly Property Item(name As String) As RibbonItem
            Get
                Dim i As Integer = IndexOf(name)
                Return If(i < 0, Nothing, Me(i))
            End Get
        End Property

        Public Sub ClearAndDisposeItems()
            Dim old As New List(Of RibbonItem)(Me)
            Clear()
            For Each item As RibbonItem In old
                item.Dispose()
            Next
        End Sub
    End Class

    ''' <summary>The tabs of a ribbon, in the order they are shown.</summary>
    Public Class RibbonTabCollection
        Inherits RibbonOwnedCollection(Of RibbonTab)

        Friend Sub New(owner As C1Ribbon)
            MyBase.New(owner)
        End Sub
    End Class

    ''' <summary>The groups of a tab, shown left to right.</summary>
    Public Class RibbonGroupCollection
        Inherits RibbonOwnedCollection(Of RibbonGroup)

        Friend Sub New(owner As RibbonTab)
            MyBase.New(owner)
        End Sub
    End Class

    ''' <summary>A page of the ribbon; its groups show while it is the selected tab.</summary>
    Public Class RibbonTab
        Inherits RibbonItem

        Private ReadOnly _groups As RibbonGroupCollection

        Public Sub New()
            _groups = New RibbonGroupCollection(Me)
        End Sub

        Public ReadOnly Property Groups As RibbonGroupCollection
            Get
                Return _groups
            End Get
        End Property

        Public ReadOnly Property Selected As Boolean
            Get
                Dim ribbon As C1Ribbon = TryCast(Parent, C1Ribbon)
                Return ribbon IsNot Nothing AndAlso ribbon.SelectedTab Is Me
            End Get
        End Property

        Friend Overrides Function ChildItems() As IEnumerable(Of RibbonItem)
            Return _groups
        End Function
    End Class

    ''' <summary>A captioned box of items on a tab.</summary>
    Public Class RibbonGroup
        Inherits RibbonItem

        Private ReadOnly _items As RibbonItemCollection

        Public Sub New()
            _items = New RibbonItemCollection(Me)
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _items
            End Get
        End Property

        Friend Overrides Function ChildItems() As IEnumerable(Of RibbonItem)
            Return _items
        End Function
    End Class

    ''' <summary>A push button; a click raises Click.</summary>
    Public Class RibbonButton
        Inherits RibbonItem

        Private _relation As Global.C1.Win.C1Ribbon.TextImageRelation
        Private _sizing As Global.C1.Win.C1Ribbon.SupportedGroupSizing
        Private _description As String = ""

        Public Event Click As EventHandler

        ''' <summary>Second text of the button, shown as its hint in menus.</summary>
        Public Property Description As String
            Get
                Return _description
            End Get
            Set(value As String)
                _description = If(value, "")
            End Set
        End Property

        Public Property SelectableInListItem As Boolean

        Public Property TextImageRelation As Global.C1.Win.C1Ribbon.TextImageRelation
            Get
                Return _relation
            End Get
            Set(value As Global.C1.Win.C1Ribbon.TextImageRelation)
                _relation = value
                NotifyChanged()
            End Set
        End Property

        Public Property SupportedGroupSizing As Global.C1.Win.C1Ribbon.SupportedGroupSizing
            Get
                Return _sizing
            End Get
            Set(value As Global.C1.Win.C1Ribbon.SupportedGroupSizing)
                _sizing = value
                NotifyChanged()
            End Set
        End Property

        ''' <summary>What a user's click does: a plain button just raises Click.</summary>
        Friend Overridable Sub PerformUserClick()
            OnClick()
        End Sub

        Friend Sub OnClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>
    ''' A button that stays pressed. Within a ToggleGroupName at most one button is pressed:
    ''' pressing one releases the others. Every change of Pressed raises PressedButtonChanged.
    ''' </summary>
    Public Class RibbonToggleButton
        Inherits RibbonButton

        Private _pressed As Boolean
        Private _groupName As String = ""

        Public Event PressedButtonChanged As EventHandler

        Public Property ToggleGroupName As String
            Get
                Return _groupName
            End Get
            Set(value As String)
                _groupName = If(value, "")
            End Set
        End Property

        Public Property Pressed As Boolean
            Get
                Return _pressed
            End Get
            Set(value As Boolean)
                If value = _pressed Then Return
                _pressed = value
                Dim released As New List(Of RibbonToggleButton)
                If value AndAlso _groupName <> "" Then
                    For Each other As RibbonToggleButton In RibbonLayout.ToggleGroup(Me)
                        If other IsNot Me AndAlso other._pressed Then
                            other._pressed = False
                            released.Add(other)
                        End If
                    Next
                End If
                NotifyChanged()
                ' All states are set before any handler runs, so each handler sees the final state.
                For Each other As RibbonToggleButton In released
                    other.OnPressedButtonChanged()
                Next
                OnPressedButtonChanged()
            End Set
        End Property

        ''' <summary>A user's click toggles the button, then raises Click.</summary>
        Friend Overrides Sub PerformUserClick()
            Pressed = Not _pressed
            OnClick()
        End Sub

        Private Sub OnPressedButtonChanged()
            RaiseEvent PressedButtonChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A text; raises MouseEnter and MouseLeave as the mouse passes over it.</summary>
    Public Class RibbonLabel
        Inherits RibbonItem

        Public Event MouseEnter As EventHandler
        Public Event MouseLeave As EventHandler

        Friend Overrides Sub OnMouseEnterItem()
            RaiseEvent MouseEnter(Me, EventArgs.Empty)
        End Sub

        Friend Overrides Sub OnMouseLeaveItem()
            RaiseEvent MouseLeave(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A dividing line; in HiddenMode it keeps its place but draws nothing.</summary>
    Public Class RibbonSeparator
        Inherits RibbonItem

        Private _hidden As Boolean

        Public Property HiddenMode As Boolean
            Get
                Return _hidden
            End Get
            Set(value As Boolean)
                _hidden = value
                NotifyChanged()
            End Set
        End Property
    End Class

    ''' <summary>A row of small items inside a group.</summary>
    Public Class RibbonToolBar
        Inherits RibbonItem

        Private ReadOnly _items As RibbonItemCollection

        Public Sub New()
            _items = New RibbonItemCollection(Me)
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _items
            End Get
        End Property

        Friend Overrides Function ChildItems() As IEnumerable(Of RibbonItem)
            Return _items
        End Function
    End Class

    ''' <summary>The items shown at the right end of the tab row.</summary>
    Public Class RibbonConfigToolBar
        Inherits RibbonToolBar
    End Class

    ''' <summary>The quick access tool bar; this program keeps it hidden and empty.</summary>
    Public Class RibbonQat
        Inherits RibbonItem
    End Class

    ''' <summary>A button that opens a drop-down list of its items; opening raises DropDown.</summary>
    Public Class RibbonMenu
        Inherits RibbonItem

        Private ReadOnly _items As RibbonItemCollection

        ''' <summary>The drop-down this menu opens, kept so hosted controls are not disposed.</summary>
        Friend MenuDropDown As ToolStripDropDownMenu

        ''' <summary>The window this menu's page shows in, when the menu is a page.</summary>
        Friend PageWindow As Form

        Public Event DropDown As EventHandler

        Public Sub New()
            _items = New RibbonItemCollection(Me)
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _items
            End Get
        End Property

        Friend Sub OnDropDown()
            RaiseEvent DropDown(Me, EventArgs.Empty)
        End Sub

        Friend Overrides Function ChildItems() As IEnumerable(Of RibbonItem)
            Return _items
        End Function
    End Class

    ''' <summary>An entry of a list (e.g. a recent file) made of its items; a click raises Click.</summary>
    Public Class RibbonListItem
        Inherits RibbonItem

        Private ReadOnly _items As RibbonItemCollection

        Public Event Click As EventHandler

        Public Sub New()
            _items = New RibbonItemCollection(Me)
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _items
            End Get
        End Property

        Friend Sub OnClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Friend Overrides Function ChildItems() As IEnumerable(Of RibbonItem)
            Return _items
        End Function
    End Class

    ''' <summary>Shows a WinForms control among the ribbon items or in a menu.</summary>
    Public Class RibbonControlHost
        Inherits RibbonItem

        Private ReadOnly _control As Control
        Private _holder As Panel

        Public Sub New(control As Control)
            _control = control
        End Sub

        Friend ReadOnly Property HostedControl As Control
            Get
                Return _control
            End Get
        End Property

        ''' <summary>The panel of the control's own size that holds it, so its Dock setting works.</summary>
        Friend Function Holder() As Panel
            If _holder Is Nothing Then
                _holder = New Panel()
                _holder.Size = _control.Size
                ' A menu sizes its entries by their preferred size; the least size keeps the control's own.
                _holder.MinimumSize = _control.Size
                _holder.Controls.Add(_control)
            End If
            Return _holder
        End Function

        ''' <summary>
        ''' The menu entry showing the control in its panel. Every opening of a menu gets a new entry
        ''' around the kept panel: Mono's menu takes the panel out of an entry that is added again,
        ''' and shows it empty.
        ''' </summary>
        Friend Function MenuHost() As ToolStripControlHost
            Dim host As New ToolStripControlHost(Holder())
            ' Mono's host disposes its control when finalized, which can meet the control's
            ' own finalized buffer and end the process; disposing the menu disposes it instead.
            GC.SuppressFinalize(host)
            host.AutoSize = False
            host.Margin = Padding.Empty
            host.Size = _holder.Size
            Return host
        End Function
    End Class

    ''' <summary>A progress bar; PerformStep advances Value by Step up to Maximum.</summary>
    Public Class RibbonProgressBar
        Inherits RibbonItem

        Private _minimum As Integer
        Private _maximum As Integer = 100
        Private _value As Integer

        Public Property Minimum As Integer
            Get
                Return _minimum
            End Get
            Set(value As Integer)
                _minimum = value
                NotifyChanged()
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return _maximum
            End Get
            Set(value As Integer)
                _maximum = value
                NotifyChanged()
            End Set
        End Property

        Public Property Value As Integer
            Get
                Return _value
            End Get
            Set(value As Integer)
                _value = value
                NotifyChanged()
            End Set
        End Property

        Public Property [Step] As Integer = 10

        Public Sub PerformStep()
            Value = Math.Min(_value + [Step], _maximum)
        End Sub
    End Class

    ''' <summary>
    ''' A combo box whose entries are ribbon items (their Text is shown). SelectedIndexChanged is
    ''' raised when the selection changes, by the user or by code; clearing the items drops the
    ''' selection without raising it.
    ''' </summary>
    Public Class RibbonComboBox
        Inherits RibbonItem

        Private ReadOnly _items As RibbonItemCollection
        Private WithEvents _box As New ComboBox()
        Private _selected As RibbonItem
        Private _syncing As Boolean
        Private _label As String = ""
        Private _style As RibbonComboBoxStyle

        Public Event SelectedIndexChanged As EventHandler

        Public Sub New()
            _items = New RibbonItemCollection(Me)
            _box.DropDownStyle = ComboBoxStyle.DropDown
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _items
            End Get
        End Property

        ''' <summary>The caption shown left of the box.</summary>
        Public Property Label As String
            Get
                Return _label
            End Get
            Set(value As String)
                _label = If(value, "")
                NotifyChanged()
            End Set
        End Property

        Public Property DropDownStyle As RibbonComboBoxStyle
            Get
                Return _style
            End Get
            Set(value As RibbonComboBoxStyle)
                _style = value
                _box.DropDownStyle = If(value = RibbonComboBoxStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        Public Property MaxDropDownItems As Integer
            Get
                Return _box.MaxDropDownItems
            End Get
            Set(value As Integer)
                _box.MaxDropDownItems = value
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return If(_selected Is Nothing, -1, _items.IndexOf(_selected))
            End Get
            Set(value As Integer)
                Dim item As RibbonItem = If(value >= 0 AndAlso value < _items.Count, _items(value), Nothing)
                If item Is _selected Then Return
                _selected = item
                SyncBox(False)
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property SelectedItem As RibbonItem
            Get
                Return _selected
            End Get
        End Property

        ''' <summary>The text in the box: the selected entry's text, or what the user typed.</summary>
        Public Overrides Property Text As String
            Get
                Return _box.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                _box.Text = If(value, "")
            End Set
        End Property

        Friend ReadOnly Property Box As ComboBox
            Get
                Return _box
            End Get
        End Property

        Friend Overrides Sub OnChildChanged()
            If _selected IsNot Nothing AndAlso Not _items.Contains(_selected) Then _selected = Nothing
            SyncBox(True)
            NotifyChanged()
        End Sub

        Friend Overrides Function ChildItems() As IEnumerable(Of RibbonItem)
            Return _items
        End Function

        ''' <summary>Shows the items (when refill is set) and the selection in the box.</summary>
        Private Sub SyncBox(refill As Boolean)
            _syncing = True
            Try
                If refill Then
                    _box.BeginUpdate()
                    _box.Items.Clear()
                    For Each item As RibbonItem In _items
                        _box.Items.Add(item.Text)
                    Next
                    _box.EndUpdate()
                End If
                If _box.SelectedIndex <> SelectedIndex Then _box.SelectedIndex = SelectedIndex
            Finally
                _syncing = False
            End Try
        End Sub

        Private Sub Box_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _box.SelectedIndexChanged
            If Not _syncing Then SelectedIndex = _box.SelectedIndex
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _box.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>
    ''' The menu behind the button at the left of the tab row: the left pane lists commands, the
    ''' right pane e.g. recent files. DroppedDown opens and closes it.
    ''' </summary>
    Public Class RibbonApplicationMenu
        Inherits RibbonItem

        Private ReadOnly _left As RibbonItemCollection
        Private ReadOnly _right As RibbonItemCollection
        Private _menu As ToolStripDropDownMenu

        Public Event DropDown As EventHandler
        Public Event DropDownClosed As EventHandler

        Public Sub New()
            _left = New RibbonItemCollection(Me)
            _right = New RibbonItemCollection(Me)
        End Sub

        Public ReadOnly Property LeftPaneItems As RibbonItemCollection
            Get
                Return _left
            End Get
        End Property

        Public ReadOnly Property RightPaneItems As RibbonItemCollection
            Get
                Return _right
            End Get
        End Property

        ''' <summary>The least width of the opened menu.</summary>
        Public Property DropDownWidth As Integer

        ''' <summary>Draws the menu button square instead of round.</summary>
        Public Property Win7Look As Boolean

        ''' <summary>
        ''' True opens the menu under its button (raising DropDown first); False closes it, which
        ''' raises DropDownClosed. A ribbon that is not shown opens nothing.
        ''' </summary>
        Public Property DroppedDown As Boolean
            Get
                Return _menu IsNot Nothing AndAlso _menu.Visible
            End Get
            Set(value As Boolean)
                If value = DroppedDown Then Return
                If Not value Then
                    _menu.Close()
                    Return
                End If
                Dim ribbon As C1Ribbon = TryCast(Parent, C1Ribbon)
                If ribbon Is Nothing OrElse Not ribbon.Visible OrElse Not ribbon.IsHandleCreated Then Return
                RaiseEvent DropDown(Me, EventArgs.Empty)
                If _menu Is Nothing Then
                    _menu = New ToolStripDropDownMenu()
                    AddHandler _menu.Closed, Sub(s, e) RaiseEvent DropDownClosed(Me, EventArgs.Empty)
                End If
                RibbonLayout.FillMenu(_menu, _left, _right)
                _menu.MinimumSize = New Size(Math.Max(0, DropDownWidth), 0)
                _menu.Show(ribbon, ribbon.ApplicationMenuLocation())
            End Set
        End Property

        Friend Overrides Function ChildItems() As IEnumerable(Of RibbonItem)
            Return _left.Concat(_right)
        End Function
    End Class

End Namespace
