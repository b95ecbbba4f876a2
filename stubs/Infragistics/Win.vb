' Stand-in for the shared Infragistics.Win types (appearances, defaultable booleans) that the
' Infragistics WinForms controls use; it and the controls in the other files are built on WinForms.
Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum GradientStyle
        Vertical
        BackwardDiagonal
    End Enum

    Public Enum Alpha
        Transparent
    End Enum

    ''' <summary>
    ''' Colours and image of a part of a control. The owner that shows BackColor or Image listens
    ''' to Changed; the other values are only kept.
    ''' </summary>
    Public Class Appearance
        Private moBackColor As Color
        Private moImage As Object

        Friend Event Changed As EventHandler

        Public Property BackColor As Color
            Get
                Return moBackColor
            End Get
            Set(value As Color)
                moBackColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        ' An Image, or an index into the owner's image list (not shown).
        Public Property Image As Object
            Get
                Return moImage
            End Get
            Set(value As Object)
                moImage = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property BackColor2 As Color
        Public Property BackGradientStyle As GradientStyle
        Public Property BorderColor As Color
        Public Property ForeColor As Color
        Public Property TextHAlignAsString As String
        Public Property ThemedElementAlpha As Alpha
    End Class

    ''' <summary>
    ''' Items kept in order and found by index or by key, like the Tabs, Toolbars and Tools
    ''' collections of the controls.
    ''' </summary>
    Public Class KeyedList(Of T)
        Inherits ObjectModel.KeyedCollection(Of String, T)

        Private ReadOnly mfKey As Func(Of T, String)

        Friend Sub New(ByVal fKey As Func(Of T, String))
            mfKey = fKey
        End Sub

        Public Sub AddRange(ByVal aItems() As T)
            For Each oItem As T In aItems
                Add(oItem)
            Next
        End Sub

        Protected Overrides Function GetKeyForItem(ByVal oItem As T) As String
            Return mfKey(oItem)
        End Function
    End Class

End Namespace
