' Stand-in for the OzUD up-down control: a box holding a date and time as Value (yyyyMMdd.HHmmss),
' shown and typed as HHMMSS (IntTime); IntDate is the date part. Up and Down step the time by one
' minute. Other settings that the designers set are plain properties.
Namespace Global.OzUD

    Public Class ValueChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Value As Decimal

        Public Sub New(ByVal _Value As Decimal)
            Value = _Value
        End Sub
    End Class

    Public Class OzUD
        Inherits UserControl

        Public Enum ENumCulletPosOnEnter
            成り行き
            Right
        End Enum

        Public Enum ENumValueOnEnter
            On入力制御
            Og
        End Enum

        Public Enum EnumInputType
            時刻6
            ReturnTime
        End Enum

        Public Event ValueChanged(ByVal sender As Object, ByVal e As ValueChangedEventArgs)

        Private WithEvents _TB As New TextBox
        Private _Value As Decimal
        Private _InSet As Boolean

        Public Sub New()
            _TB.Dock = DockStyle.Fill
            _TB.BorderStyle = Windows.Forms.BorderStyle.None
            Controls.Add(_TB)
        End Sub

        Public Property Value As Decimal
            Get
                Return _Value
            End Get
            Set(value As Decimal)
                If value = _Value Then Exit Property
                _Value = value
                _InSet = True
                _TB.Text = IntTime.ToString("000000")
                _InSet = False
                RaiseEvent ValueChanged(Me, New ValueChangedEventArgs(_Value))
            End Set
        End Property

        Public Property IntDate As Long
            Get
                Return CLng(Decimal.Truncate(_Value))
            End Get
            Set(value As Long)
                Me.Value = value + IntTime / 1000000D
            End Set
        End Property

        Public Property IntTime As Long
            Get
                Return CLng(Decimal.Round((_Value - Decimal.Truncate(_Value)) * 1000000D))
            End Get
            Set(value As Long)
                Me.Value = IntDate + value / 1000000D
            End Set
        End Property

        Private Sub _TB_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _TB.TextChanged
            Dim _T As Long
            If _InSet Then Exit Sub
            ' Six digits HHMMSS; anything else is left until it is one.
            If _TB.Text.Length = 6 AndAlso Long.TryParse(_TB.Text, _T) AndAlso _T \ 10000 < 24 AndAlso (_T Mod 10000) \ 100 < 60 AndAlso _T Mod 100 < 60 Then
                IntTime = _T
            End If
        End Sub

        Private Sub _TB_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _TB.KeyDown
            Dim _Min As Long = IntTime \ 10000 * 60 + (IntTime Mod 10000) \ 100
            If e.KeyCode = Keys.Up Then
                _Min = (_Min + 1) Mod 1440
            ElseIf e.KeyCode = Keys.Down Then
                _Min = (_Min + 1439) Mod 1440
            Else
                Exit Sub
            End If
            e.Handled = True
            IntTime = _Min \ 60 * 10000 + (_Min Mod 60) * 100 + IntTime Mod 100
        End Sub

        Public Property AddButtonColor As Color
        Public Property AllowKeyInput As Boolean
        Public Property AutoIncrement As Boolean
        Public Property CulletPositionOnEnter As ENumCulletPosOnEnter
        Public Property DecimalPlaces As Integer
        Public Property Increment As Decimal
        Public Property InputType As EnumInputType
        Public Property InsertMode As Boolean
        Public Property Maximum As Decimal
        Public Property Minimum As Decimal
        Public Property PaddingZeroLength As Integer
        Public Property Preset As Decimal
        Public Property SelectionColor As Color
        Public Property SubButtonColor As Color
        Public Property TextAlign As HorizontalAlignment
        Public Property ThousandsSeparator As Boolean
        Public Property ValueOnEnter As ENumValueOnEnter
    End Class

End Namespace
