Partial Class MessageDialog
    Inherits System.Windows.Forms.Form

    Protected ButtonOK As ControlBasisButton = Nothing
    Protected ButtonCancel As ControlBasisButton = Nothing
    Protected TextDetails As TextBox = Nothing

End Class
