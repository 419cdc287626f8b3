''' <summary>
''' Declares the license form class with no members of its own.
''' </summary>
Public Class FormLicense

End Class
