' Combo box that switches its background colour as focus enters and leaves, using two colours set
' by the caller.
Namespace GarrolioCombBoxEx

    'フォーカスがある間は背景色を OnBackColor に、ない時は OutBackColor にするコンボボックス
    Public Class GarrolioComboBoxEx
        Inherits System.Windows.Forms.ComboBox

        Public Property OnBackColor As Color
        Public Property OutBackColor As Color

        Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
            ' The colour is set before the base handler runs, so GotFocus subscribers already see
            ' OnBackColor.
            Me.BackColor = Me.OnBackColor
            MyBase.OnGotFocus(e)
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
            Me.BackColor = Me.OutBackColor
            MyBase.OnLostFocus(e)
        End Sub

    End Class

End Namespace
