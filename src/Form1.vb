''' <summary>
''' Declares the Form1 class, which defines no members, handlers or state.
''' </summary>
Public Class Form1


End Class
