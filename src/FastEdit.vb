''' <summary>A text box for numbers; ClearCtrl shows 0 in it after clearing.</summary>
Public Class FastEdit
    Inherits TextBox
End Class
