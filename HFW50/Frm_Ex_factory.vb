''' <summary>
''' Declares a form type with no members of its own, so it behaves as a plain Windows Forms Form
''' with default size and no controls.
''' </summary>
Public Class Frm_Ex_factory
    Inherits Form
End Class
