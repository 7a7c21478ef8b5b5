''' <summary>
''' Splash dialog form that only initializes its base form and components.
''' </summary>
Public Class SplashDialog

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

End Class
