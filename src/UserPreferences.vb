''' <summary>
''' Holds one shared colour scheme instance for the whole application.
''' </summary>
Public Class UserPreferences
    Public Shared UserColours As DefaultColScheme = New DefaultColScheme
End Class
