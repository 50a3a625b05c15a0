Imports System.Windows

Public Class App
    Inherits Application

    ''' <summary>
    ''' Once startup fires, a new MainPage becomes the visual the application shows.
    ''' </summary>
    Private Sub Application_Startup(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Startup
        Me.RootVisual = New MainPage()
    End Sub
End Class
