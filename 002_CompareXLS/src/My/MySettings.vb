Namespace My

    ''' <summary>
    ''' The stored compare options that CompareXLSSettings reads and saves.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property CompareValues() As Boolean
            Get
                Return CType(Me("CompareValues"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CompareValues") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property CompareFormulas() As Boolean
            Get
                Return CType(Me("CompareFormulas"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CompareFormulas") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property CompareFonts() As Boolean
            Get
                Return CType(Me("CompareFonts"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CompareFonts") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property CompareDecimals() As Boolean
            Get
                Return CType(Me("CompareDecimals"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CompareDecimals") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property CompareAlignment() As Boolean
            Get
                Return CType(Me("CompareAlignment"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CompareAlignment") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property CompareComments() As Boolean
            Get
                Return CType(Me("CompareComments"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CompareComments") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property CompareRowWise() As Boolean
            Get
                Return CType(Me("CompareRowWise"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CompareRowWise") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property HighlightChanges() As Boolean
            Get
                Return CType(Me("HighlightChanges"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("HighlightChanges") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property HideMatchingRowCol() As Boolean
            Get
                Return CType(Me("HideMatchingRowCol"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("HideMatchingRowCol") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Yellow")> _
        Public Property ChangeColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("ChangeColor"), Global.System.Drawing.Color)
            End Get
            Set(ByVal value As Global.System.Drawing.Color)
                Me("ChangeColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property ExcelReportFolder() As String
            Get
                Return CType(Me("ExcelReportFolder"), String)
            End Get
            Set(ByVal value As String)
                Me("ExcelReportFolder") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property OutPutReportOn() As Integer
            Get
                Return CType(Me("OutPutReportOn"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("OutPutReportOn") = value
            End Set
        End Property
    End Class
End Namespace
