Public Class PelbenorSplashScreen
End Class
