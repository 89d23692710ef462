' Stand-in for the maker's control library (WakoCombBoxEx / WakoDateTimePicker), which can't be had:
' only the controls and members that the program's forms use.

Namespace WakoCombBoxEx

    ' ComboBox whose back colour is OnBackColor while it has the focus and OutBackColor otherwise.
    Public Class WakoComboBoxEx
        Inherits ComboBox

        Public Property OnBackColor As Color = Color.LemonChiffon
        Public Property OutBackColor As Color = Color.White

        Protected Overrides Sub OnEnter(e As EventArgs)
            Me.BackColor = OnBackColor
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnLeave(e As EventArgs)
            Me.BackColor = OutBackColor
            MyBase.OnLeave(e)
        End Sub

    End Class

End Namespace

Namespace WakoDateTimePicker

    ' A plain DateTimePicker.
    Public Class WakoDateTimePicker
        Inherits DateTimePicker
    End Class

End Namespace
