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

        ''' <summary>
        ''' The kind is ignored in this stub, while DevExpress stores it as the button's Kind.
        ''' </summary>
        Public Sub New(kind As ButtonPredefines)
        End Sub
    End Class

    ' A collection that tells its owner about every change (pages, groups, links, combo items).
    Public Class MeldendeListe(Of T)
        Inherits System.Collections.ObjectModel.Collection(Of T)
        Friend Hinzugefügt As Action(Of T)
        Friend Geändert As Action

        Public Sub AddRange(items As IEnumerable(Of T))
            For Each x In items
                Add(x)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            If Hinzugefügt IsNot Nothing Then Hinzugefügt(item)
            If Geändert IsNot Nothing Then Geändert()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            If Geändert IsNot Nothing Then Geändert()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            MyBase.SetItem(index, item)
            If Hinzugefügt IsNot Nothing Then Hinzugefügt(item)
            If Geändert IsNot Nothing Then Geändert()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            If Geändert IsNot Nothing Then Geändert()
        End Sub
    End Class

    ' The items of a RepositoryItemComboBox: the added objects themselves.
    Public Class ComboBoxItemCollection
        Inherits MeldendeListe(Of Object)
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
        Friend Besitzer As CheckedListBoxControl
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
                If Besitzer IsNot Nothing Then Besitzer.ZustandGeändert()
            End Set
        End Property
    End Class

    Public Class CheckedListBoxItemCollection
        Private ReadOnly _besitzer As CheckedListBoxControl

        Friend Sub New(besitzer As CheckedListBoxControl)
            _besitzer = besitzer
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As CheckedListBoxItem
            Get
                Return CType(_besitzer.Einträge(index), CheckedListBoxItem)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _besitzer.Einträge.Count
            End Get
        End Property

        Public Function Add(value As Object) As Integer
            Return Add(value, False)
        End Function

        Public Function Add(value As Object, isChecked As Boolean) As Integer
            Return _besitzer.Einträge.Add(New CheckedListBoxItem(value, If(isChecked, CheckState.Checked, CheckState.Unchecked)) With {.Besitzer = _besitzer})
        End Function

        Public Sub Clear()
            _besitzer.Einträge.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' Empty here, unlike the DevExpress arguments with Index and State, so a handler cannot tell
    ''' which item changed.
    ''' </summary>
    Public Class ItemCheckEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Only Cancel is given here; the DevExpress arguments also carry Index, OldValue and NewValue.
    ''' </summary>
    Public Class ItemCheckingEventArgs
        Inherits System.ComponentModel.CancelEventArgs
    End Class

End Namespace
