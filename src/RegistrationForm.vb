Public Class RegistrationForm
    Inherits Form
End Class
