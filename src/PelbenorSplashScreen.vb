Public Class PelbenorSplashScreen
    Inherits Form
End Class
