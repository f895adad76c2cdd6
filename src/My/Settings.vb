Namespace My

    Partial Friend NotInheritable Class MySettings

        ' Mono schreibt jede Einstellung, die noch auf ihrem Vorgabewert steht, leer in user.config;
        ' darum bekommt jede vor dem Speichern ihren Wert gesetzt.
        Public Overrides Sub Save()
            ' Me(p.Name) returns the stored value or, failing that, the value parsed from the
            ' property's DefaultSettingValueAttribute; writing it straight back makes every
            ' property count as set.
            For Each p As Global.System.Configuration.SettingsProperty In Properties
                Me(p.Name) = Me(p.Name)
            Next
            ' The base save runs only after the loop, so the file gets the values just written
            ' back; saving first would store the defaults empty again.
            MyBase.Save()
        End Sub

        ''' <summary>
        ''' Each property below reads and writes the store under a key spelled exactly like the
        ''' property name; renaming one without its key string loses the value already stored for
        ''' existing users.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property lUpgraded() As Boolean
            Get
                Return CType(Me("lUpgraded"), Boolean)
            End Get
            Set(value As Boolean)
                Me("lUpgraded") = value
            End Set
        End Property

        ''' <summary>
        ''' Boolean settings start as False because the attribute's text "False" is parsed to the
        ''' property type.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property Zeige_Bonusleiste() As Boolean
            Get
                Return CType(Me("Zeige_Bonusleiste"), Boolean)
            End Get
            Set(value As Boolean)
                Me("Zeige_Bonusleiste") = value
            End Set
        End Property

        ''' <summary>
        ''' With an empty default, the getter returns empty text when no bank has been stored.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Ausgewählte_bank() As String
            Get
                Return CType(Me("Ausgewählte_bank"), String)
            End Get
            Set(value As String)
                Me("Ausgewählte_bank") = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as text like Ausgewählte_bank; both are empty by default.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Ausgewähltes_Konto() As String
            Get
                Return CType(Me("Ausgewähltes_Konto"), String)
            End Get
            Set(value As String)
                Me("Ausgewähltes_Konto") = value
            End Set
        End Property

        ''' <summary>
        ''' The default text "0, 0" becomes a Point with X 0 and Y 0, so a stored position of 0, 0
        ''' cannot be told apart from one never saved.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0, 0")> _
        Public Property Banking_Location() As Global.System.Drawing.Point
            Get
                Return CType(Me("Banking_Location"), Global.System.Drawing.Point)
            End Get
            Set(value As Global.System.Drawing.Point)
                Me("Banking_Location") = value
            End Set
        End Property

        ''' <summary>
        ''' Likewise the default Size is 0 wide and 0 high.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0, 0")> _
        Public Property Banking_Size() As Global.System.Drawing.Size
            Get
                Return CType(Me("Banking_Size"), Global.System.Drawing.Size)
            End Get
            Set(value As Global.System.Drawing.Size)
                Me("Banking_Size") = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text rather than as a FormWindowState value; empty by default.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Banking_WindowState() As String
            Get
                Return CType(Me("Banking_WindowState"), String)
            End Get
            Set(value As String)
                Me("Banking_WindowState") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property KS_Checked() As Boolean
            Get
                Return CType(Me("KS_Checked"), Boolean)
            End Get
            Set(value As Boolean)
                Me("KS_Checked") = value
            End Set
        End Property

        ''' <summary>
        ''' The only String setting here with a non-empty default, "PDF".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("PDF")> _
        Public Property Kontoauszug_format() As String
            Get
                Return CType(Me("Kontoauszug_format"), String)
            End Get
            Set(value As String)
                Me("Kontoauszug_format") = value
            End Set
        End Property

        ''' <summary>
        ''' Empty by default; the loop in Save writes that empty value explicitly.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Kontoauszüge_pfad() As String
            Get
                Return CType(Me("Kontoauszüge_pfad"), String)
            End Get
            Set(value As String)
                Me("Kontoauszüge_pfad") = value
            End Set
        End Property
    End Class
End Namespace
