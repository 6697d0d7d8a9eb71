''' <summary>
''' Declares the frmControlarAnexos class with no members of its own.
''' </summary>
Public Class frmControlarAnexos

End Class
