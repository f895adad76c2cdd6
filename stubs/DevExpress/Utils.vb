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

    ''' <summary>
    ''' These flags are never read or set in this stub, and AppearanceObject applies any non-empty
    ''' colour or font it holds; in DevExpress, setting BackColor or Font turns the matching Use
    ''' flag on, and a flag that is off keeps that setting from being used.
    ''' </summary>
    Public Class AppearanceOptions
        Public Property UseFont As Boolean
        Public Property UseBackColor As Boolean
    End Class

    Public Class TextOptions
        Friend Besitzer As AppearanceObject
        Private _h As HorzAlignment
        Public Property HAlignment As HorzAlignment
            Get
                Return _h
            End Get
            Set(value As HorzAlignment)
                _h = value
                If Besitzer IsNot Nothing Then Besitzer.Anwenden()
            End Set
        End Property
    End Class

    ' Every set is applied at once to the control the object belongs to (Ziel), if any.
    Public Class AppearanceObject
        Private _back As Color = Color.Empty, _fore As Color = Color.Empty, _font As Font
        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions With {.Besitzer = Me}
        Friend Ziel As Control

        Friend Sub Anwenden()
            If Ziel Is Nothing Then Return
            If Font IsNot Nothing Then Ziel.Font = Font
            If Not BackColor.IsEmpty Then Ziel.BackColor = BackColor
            If Not ForeColor.IsEmpty Then Ziel.ForeColor = ForeColor
            Dim ausrichtung = If(TextOptions.HAlignment = HorzAlignment.Near, ContentAlignment.MiddleLeft,
                              If(TextOptions.HAlignment = HorzAlignment.Far, ContentAlignment.MiddleRight, ContentAlignment.MiddleCenter))
            If TypeOf Ziel Is ButtonBase Then CType(Ziel, ButtonBase).TextAlign = ausrichtung
            If TypeOf Ziel Is Label Then CType(Ziel, Label).TextAlign = ausrichtung
        End Sub

        Public Property BackColor As Color
            Get
                Return _back
            End Get
            Set(value As Color)
                _back = value
                Anwenden()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _fore
            End Get
            Set(value As Color)
                _fore = value
                Anwenden()
            End Set
        End Property

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                Anwenden()
            End Set
        End Property
    End Class

    ' Display format of a grid column: FormatString applied to numbers and dates.
    Public Class FormatInfo
        Public Property FormatType As FormatType
        Public Property FormatString As String = ""

        ''' <summary>
        ''' FormatType is never read in this stub: a non-empty FormatString is applied to any
        ''' formattable non-string value, whereas in DevExpress FormatType None leaves the value
        ''' unformatted.
        ''' </summary>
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
