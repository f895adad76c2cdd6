' Stand-in for the DevExpress editor helper types (DevExpress.XtraEditors.Controls): enums, editor
' buttons, list items and their collections, and the check event arguments.
Namespace DevExpress.XtraEditors.Controls

    Public Enum BorderStyles
        [Default]
        NoBorder
        Simple
    End Enum

    Public Enum ButtonPredefines
        Glyph
        Ellipsis
        Combo
        DropDown
    End Enum

    Public Enum TextEditStyles
        Standard
        DisableTextEditor
    End Enum

    Public Class EditorButton
        Public Sub New()
        End Sub

        Public Sub New(kind As ButtonPredefines)
        End Sub
    End Class

    ' A collection that tells its owner about every change (pages, groups, links, combo items).
    Public Class NotifyingList(Of T)
        Inherits System.Collections.ObjectModel.Collection(Of T)
        Friend Added As Action(Of T)
        Friend Changed As Action

        Public Sub AddRange(items As IEnumerable(Of T))
            For Each x In items
                Add(x)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            If Added IsNot Nothing Then Added(item)
            If Changed IsNot Nothing Then Changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            If Changed IsNot Nothing Then Changed()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            MyBase.SetItem(index, item)
            If Added IsNot Nothing Then Added(item)
            If Changed IsNot Nothing Then Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            If Changed IsNot Nothing Then Changed()
        End Sub
    End Class

    ' The items of a RepositoryItemComboBox: the added objects themselves.
    Public Class ComboBoxItemCollection
        Inherits NotifyingList(Of Object)
    End Class

    Public Class ListBoxItem
        Public Property Value As Object

        Public Sub New(value As Object)
            Me.Value = value
        End Sub

        Public Overrides Function ToString() As String
            Return If(Value Is Nothing, "", Value.ToString())
        End Function
    End Class

    ' Setting CheckState from code repaints the list and raises ItemCheck (no ItemChecking).
    Public Class CheckedListBoxItem
        Inherits ListBoxItem
        Friend Owner As CheckedListBoxControl
        Private _state As CheckState

        Public Sub New(value As Object, state As CheckState)
            MyBase.New(value)
            _state = state
        End Sub

        Public Property CheckState As CheckState
            Get
                Return _state
            End Get
            Set(value As CheckState)
                If _state = value Then Return
                _state = value
                If Owner IsNot Nothing Then Owner.OnItemStateChanged(Me)
            End Set
        End Property
    End Class

    Public Class CheckedListBoxItemCollection
        Implements IEnumerable
        Private ReadOnly _owner As CheckedListBoxControl

        Friend Sub New(owner As CheckedListBoxControl)
            _owner = owner
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As CheckedListBoxItem
            Get
                Return CType(_owner.BaseItems(index), CheckedListBoxItem)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _owner.BaseItems.Count
            End Get
        End Property

        Public Function Add(value As Object) As Integer
            Return Add(value, False)
        End Function

        Public Function Add(value As Object, isChecked As Boolean) As Integer
            Return Add(value, If(isChecked, CheckState.Checked, CheckState.Unchecked))
        End Function

        Public Function Add(value As Object, state As CheckState) As Integer
            Return _owner.BaseItems.Add(New CheckedListBoxItem(value, state) With {.Owner = _owner})
        End Function

        Public Sub Clear()
            _owner.BaseItems.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _owner.BaseItems.GetEnumerator()
        End Function
    End Class

    Public Class ItemCheckEventArgs
        Inherits EventArgs
        Public ReadOnly Property Index As Integer
        Public ReadOnly Property State As CheckState

        Public Sub New(index As Integer, state As CheckState)
            Me.Index = index
            Me.State = state
        End Sub
    End Class

    Public Class ItemCheckingEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Public ReadOnly Property Index As Integer
        Public ReadOnly Property NewValue As CheckState
        Public ReadOnly Property OldValue As CheckState

        Public Sub New(index As Integer, newValue As CheckState, oldValue As CheckState)
            Me.Index = index
            Me.NewValue = newValue
            Me.OldValue = oldValue
        End Sub
    End Class

End Namespace
