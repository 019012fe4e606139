' Stand-in for GrapeCity InputMan (GrapeCity.Win.Input), a commercial control library that can't
' be had here. Only what Form1 uses: the Date control is a plain control that holds its Value
' and shows it; the other types hold the settings the designer gives them.
Imports System.ComponentModel
Imports System.Drawing

Namespace Global.GrapeCity.Win.Input

    Public Enum ButtonPosition
        LeftSide = 0
        RightSide = 1
    End Enum

    Public Enum Visibility
        NotShown = 0
        Showing = 1
    End Enum

    Public Enum HighlightText
        None = 0
        All = 1
    End Enum

    Public Class DateTimeEx
        Public ReadOnly Value As DateTime

        Public Sub New(ByVal Value As DateTime)
            Me.Value = Value
        End Sub

        Public Overrides Function ToString() As String
            Return Value.ToString("yyyy/MM/dd")
        End Function
    End Class

    Public Class DateFormat
        Public ReadOnly Pattern As String

        Public Sub New(ByVal Pattern As String, ByVal Prompt As String, ByVal NullText As String)
            Me.Pattern = Pattern
        End Sub
    End Class

    Public Class DateDisplayFormat
        Inherits DateFormat

        Public Sub New(ByVal Pattern As String, ByVal Prompt As String, ByVal NullText As String)
            MyBase.New(Pattern, Prompt, NullText)
        End Sub
    End Class

    Public Class ShortcutCollection
    End Class

    Public Class Spin
        Public Sub New(ByVal Increment As Integer, ByVal Decimals As Integer, ByVal Wrap As Boolean, ByVal AllowSpin As Boolean, ByVal Position As ButtonPosition, ByVal Repeat As Boolean, ByVal Visible As Visibility, ByVal FlatStyle As System.Windows.Forms.FlatStyle)
        End Sub
    End Class

    Public Class DropDownCalendar
        Public Font As Font
        Public HeaderFormat As String
        Public Size As Size
    End Class

    ''' <summary>
    ''' This is a Label here, so the date cannot be typed or picked, unlike in the InputMan
    ''' control's edit box and drop-down calendar.
    ''' </summary>
    Public Class [Date]
        Inherits System.Windows.Forms.Label
        Implements ISupportInitialize

        Private mValue As DateTimeEx
        Public DisplayFormat As DateDisplayFormat
        Public Format As DateFormat
        Public HighlightText As HighlightText
        Public Shortcuts As ShortcutCollection
        Public Spin As Spin
        Public ReadOnly DropDownCalendar As New DropDownCalendar

        Public Property Value() As DateTimeEx
            Get
                Return mValue
            End Get
            Set(ByVal Value As DateTimeEx)
                mValue = Value
                ' Text always shows yyyy/MM/dd and ignores DisplayFormat, which the InputMan
                ' control uses to format its text.
                Text = If(Value Is Nothing, "", Value.ToString())
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
