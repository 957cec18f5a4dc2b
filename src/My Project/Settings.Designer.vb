Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.10.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("4")> _
        Public Property resolution() As Integer
            Get
                Return CType(Me("resolution"), Integer)
            End Get
            Set
                Me("resolution") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("IPAGothic")> _
        Public Property Font() As String
            Get
                Return CType(Me("Font"), String)
            End Get
            Set
                Me("Font") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("10")> _
        Public Property ScaleFontSize() As Single
            Get
                Return CType(Me("ScaleFontSize"), Single)
            End Get
            Set
                Me("ScaleFontSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("14")> _
        Public Property YearFontSize() As Single
            Get
                Return CType(Me("YearFontSize"), Single)
            End Get
            Set
                Me("YearFontSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("10")> _
        Public Property MapInformationFontSize() As Single
            Get
                Return CType(Me("MapInformationFontSize"), Single)
            End Get
            Set
                Me("MapInformationFontSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("9")> _
        Public Property OutMapInformationFontSize() As Single
            Get
                Return CType(Me("OutMapInformationFontSize"), Single)
            End Get
            Set
                Me("OutMapInformationFontSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("10")> _
        Public Property MarkFontSize() As Single
            Get
                Return CType(Me("MarkFontSize"), Single)
            End Get
            Set
                Me("MarkFontSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0.1")> _
        Public Property ZoomRation() As Single
            Get
                Return CType(Me("ZoomRation"), Single)
            End Get
            Set
                Me("ZoomRation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("tokyo")> _
        Public Property LastUsedDetaset() As String
            Get
                Return CType(Me("LastUsedDetaset"), String)
            End Get
            Set
                Me("LastUsedDetaset") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("mark.kmk")> _
        Public Property LastAccessKMKfilePath() As String
            Get
                Return CType(Me("LastAccessKMKfilePath"), String)
            End Get
            Set
                Me("LastAccessKMKfilePath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property EraPrintType() As Integer
            Get
                Return CType(Me("EraPrintType"), Integer)
            End Get
            Set
                Me("EraPrintType") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property CacheFLag() As Boolean
            Get
                Return CType(Me("CacheFLag"), Boolean)
            End Get
            Set
                Me("CacheFLag") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property kmlPointFrameWidth() As Integer
            Get
                Return CType(Me("kmlPointFrameWidth"), Integer)
            End Get
            Set
                Me("kmlPointFrameWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("10")> _
        Public Property kmlPointSize() As Integer
            Get
                Return CType(Me("kmlPointSize"), Integer)
            End Get
            Set
                Me("kmlPointSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property kmlPointShape() As Integer
            Get
                Return CType(Me("kmlPointShape"), Integer)
            End Get
            Set
                Me("kmlPointShape") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")> _
        Public Property kmlPointFrameColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("kmlPointFrameColor"), Global.System.Drawing.Color)
            End Get
            Set
                Me("kmlPointFrameColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Red")> _
        Public Property kmlPointInnerColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("kmlPointInnerColor"), Global.System.Drawing.Color)
            End Get
            Set
                Me("kmlPointInnerColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Blue")> _
        Public Property gpxLineColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("gpxLineColor"), Global.System.Drawing.Color)
            End Get
            Set
                Me("gpxLineColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("2")> _
        Public Property gpxLineWidth() As Integer
            Get
                Return CType(Me("gpxLineWidth"), Integer)
            End Get
            Set
                Me("gpxLineWidth") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.kjmap3.My.MySettings
            Get
                Return Global.kjmap3.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
