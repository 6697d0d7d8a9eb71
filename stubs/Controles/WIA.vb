' Stand-in for Windows Image Acquisition, which drives a scanner (a device) and exists only on
' Windows. A scanner exists when the environment variable WIA_SCANNER_IMAGEM names an image file:
' ShowSelectDevice then returns it, and ShowAcquireImage returns that file's bytes, or Nothing when
' the file is missing (the user cancelled). With the variable unset there is no scanner.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace WIA
    Public Enum WiaDeviceType
        ScannerDeviceType = 1
    End Enum

    Public Enum WiaImageIntent
        TextIntent = 4
    End Enum

    Public Enum WiaImageBias
        MinimizeSize = 65536
    End Enum

    Public Class Device
    End Class

    Public Class Vector
        Public Property BinaryData As Object
    End Class

    Public Class ImageFile
        Public ReadOnly Property FileData As New Vector
    End Class

    Public Class CommonDialog
        Private Shared ReadOnly Property Imagem As String
            Get
                Return Environment.GetEnvironmentVariable("WIA_SCANNER_IMAGEM")
            End Get
        End Property

        Public Function ShowSelectDevice(ByVal deviceType As WiaDeviceType) As Device
            If String.IsNullOrEmpty(Imagem) Then Throw New COMException("No WIA device of the selected type is available.", &H80210015)
            Return New Device
        End Function

        Public Function ShowAcquireImage(ByVal deviceType As WiaDeviceType, ByVal intent As WiaImageIntent, ByVal bias As WiaImageBias, ByVal formatID As String,
                                         ByVal alwaysSelectDevice As Boolean, ByVal useCommonUI As Boolean, ByVal cancelError As Boolean) As ImageFile
            If String.IsNullOrEmpty(Imagem) Then Throw New COMException("No WIA device of the selected type is available.", &H80210015)
            If Not File.Exists(Imagem) Then Return Nothing
            Dim imagemEscaneada As New ImageFile
            imagemEscaneada.FileData.BinaryData = File.ReadAllBytes(Imagem)
            Return imagemEscaneada
        End Function
    End Class
End Namespace
