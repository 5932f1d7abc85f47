''' <summary>
''' The application class has no members of its own in this code.
''' </summary>
Class Application

End Class
