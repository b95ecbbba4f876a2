' Stand-in for the Infragistics expandable group box (Infragistics.Win.Misc), built on the
' WinForms GroupBox: Expanded, or a click on the caption, folds it to its caption or opens it
' again with its panel.
Namespace Infragistics.Win.Misc

    Public Enum GroupBoxViewStyle
        Office2003
    End Enum

    Public Enum GroupBoxExpansionIndicator
        Near
    End Enum

    Public Enum GroupBoxHeaderClickAction
        ToggleExpansion
    End Enum

    Public Class UltraExpandableGroupBox
        Inherits GroupBox
        Implements ISupportInitialize

        Private Const miCollapsedHeight As Integer = 24
        Private mbExpanded As Boolean = True

        Public Event ExpandedStateChanged As EventHandler

        Public Property ExpandedSize As Size
        Public Property ExpansionIndicator As GroupBoxExpansionIndicator
        Public Property HeaderClickAction As GroupBoxHeaderClickAction
        Public Property UseHotTracking As DefaultableBoolean
        Public Property UseMnemonic As Boolean
        ''' <summary>
        ''' ViewStyle, ExpansionIndicator and UseHotTracking are only stored here and drawn as a
        ''' plain GroupBox.
        ''' </summary>
        Public Property ViewStyle As GroupBoxViewStyle

        Public Property BackColorInternal As Color
            Get
                Return BackColor
            End Get
            Set(value As Color)
                BackColor = value
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return mbExpanded
            End Get
            Set(value As Boolean)
                If value = mbExpanded Then Return
                mbExpanded = value
                For Each oPanel As UltraExpandableGroupBoxPanel In Controls.OfType(Of UltraExpandableGroupBoxPanel)()
                    oPanel.Dock = DockStyle.Fill
                    oPanel.Visible = value
                Next
                If value Then
                    Size = ExpandedSize
                Else
                    ExpandedSize = Size
                    Height = miCollapsedHeight
                End If
                RaiseEvent ExpandedStateChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            ' The caption click toggles the box whatever HeaderClickAction holds; in Infragistics
            ' only the ToggleExpansion setting does this.
            If e.Y < DisplayRectangle.Top Then Expanded = Not Expanded
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraExpandableGroupBoxPanel
        Inherits Panel
    End Class

End Namespace
