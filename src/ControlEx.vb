' The form's designer creates these and declares them as the plain controls that they are.
Public Class CheckBoxEx
    Inherits CheckBox
End Class

Public Class RadioButtonEx
    Inherits RadioButton
End Class

Public Class ButtonEx
    Inherits Button
End Class
