''' <summary>
''' Splash screen form whose class adds no members of its own.
''' </summary>
Public Class SplashScreen

End Class
