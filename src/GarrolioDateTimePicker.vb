Namespace GarrolioDateTimePicker

    '日付入力用の DateTimePicker
    Public Class GarrolioDateTimePicker
        Inherits System.Windows.Forms.DateTimePicker
    End Class

End Namespace
