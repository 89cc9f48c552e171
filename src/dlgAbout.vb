Public Class dlgAbout
    Inherits Form
End Class
