' Stand-in for the DevExpress helper types (DevExpress.Utils, DevExpress.Data): enums, appearance and display formats.
Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True] = 0
        [False] = 1
        [Default] = 2
    End Enum

    Public Enum FormatType
        None
        Numeric
        DateTime
        Custom
    End Enum

    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum

    Public Enum Locations
        [Default]
        Left
        Top
        Right
        Bottom
    End Enum

    Public Class AppearanceOptions
        Public Property UseFont As Boolean
        Public Property UseBackColor As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseTextOptions As Boolean
    End Class

    Public Class TextOptions
        Friend Owner As AppearanceObject
        Private _h As HorzAlignment
        Public Property HAlignment As HorzAlignment
            Get
                Return _h
            End Get
            Set(value As HorzAlignment)
                _h = value
                If Owner IsNot Nothing Then Owner.OnChanged()
            End Set
        End Property
    End Class

    ' Changed is raised on every set so that the owning control can apply the values.
    Public Class AppearanceObject
        Private _back As Color = Color.Empty, _fore As Color = Color.Empty, _font As Font
        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions With {.Owner = Me}
        Public Event Changed As EventHandler

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Property BackColor As Color
            Get
                Return _back
            End Get
            Set(value As Color)
                _back = value
                OnChanged()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _fore
            End Get
            Set(value As Color)
                _fore = value
                OnChanged()
            End Set
        End Property

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                OnChanged()
            End Set
        End Property
    End Class

    ' Display format of a grid column: FormatString applied to numbers and dates.
    Public Class FormatInfo
        Public Property FormatType As FormatType
        Public Property FormatString As String = ""

        Public Function GetDisplayText(value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            If FormatString <> "" AndAlso (TypeOf value Is IFormattable) AndAlso Not TypeOf value Is String Then
                Dim f = If(FormatString.Contains("{"), FormatString, "{0:" & FormatString & "}")
                Try
                    Return String.Format(f, value)
                Catch ex As FormatException
                End Try
            End If
            Return value.ToString()
        End Function
    End Class

End Namespace

Namespace DevExpress.Data

    Public Enum SummaryItemType
        None
        Sum
        Min
        Max
        Count
        Average
        Custom
    End Enum

End Namespace
