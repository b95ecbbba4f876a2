' Stand-in for the Infragistics editors (Infragistics.Win.UltraWinEditors), built on WinForms:
' the track bar on TrackBar, the date editor on DateTimePicker.
Namespace Infragistics.Win.UltraWinEditors

    Public Enum TrackClickAction
        StepTowards
        Page
    End Enum

    Public Enum TrackBarViewStyle
        Office
        Office2003
    End Enum

    Public Class TrackBarButtonSettings
        Public Property ShowIncrementButtons As DefaultableBoolean
        Public Property ShowMinMaxButtons As DefaultableBoolean
    End Class

    Public Class TrackBarTickmarkSettings
        Public Property Frequency As Integer
        Public Property Visible As DefaultableBoolean
    End Class

    Public Class UltraTrackBar
        Inherits TrackBar

        Public ReadOnly Property ButtonSettings As TrackBarButtonSettings = New TrackBarButtonSettings()
        Public ReadOnly Property TickmarkSettingsMajor As TrackBarTickmarkSettings = New TrackBarTickmarkSettings()
        Public ReadOnly Property TickmarkSettingsMinor As TrackBarTickmarkSettings = New TrackBarTickmarkSettings()
        Public Property TrackClickAction As TrackClickAction
        Public Property ViewStyle As TrackBarViewStyle

        Public Property MinValue As Integer
            Get
                Return Minimum
            End Get
            Set(value As Integer)
                Minimum = value
            End Set
        End Property

        Public Property MaxValue As Integer
            Get
                Return Maximum
            End Get
            Set(value As Integer)
                Maximum = value
            End Set
        End Property

        Public Property ValueObject As Object
            Get
                Return Value
            End Get
            Set(value As Object)
                Me.Value = CInt(value)
            End Set
        End Property
    End Class

    Public Class UltraDateTimeEditor
        Inherits DateTimePicker
        Implements ISupportInitialize

        ''' <summary>
        ''' Appearance is stored and never applied here, unlike Infragistics, where it sets the
        ''' editor's colours and font.
        ''' </summary>
        Public Property Appearance As Appearance

        Public Property FormatString As String
            Get
                Return CustomFormat
            End Get
            Set(value As String)
                CustomFormat = value
                Format = DateTimePickerFormat.Custom
            End Set
        End Property

        ' A read-only editor takes no input: the picker is disabled.
        Public Property [ReadOnly] As Boolean
            Get
                Return Not Enabled
            End Get
            Set(value As Boolean)
                ' In Infragistics a read-only editor stays enabled and only refuses edits; here
                ' the whole picker greys out and takes no focus.
                Enabled = Not value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
