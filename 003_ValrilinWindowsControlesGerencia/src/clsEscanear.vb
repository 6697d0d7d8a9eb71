' Gets one scanned page as a Bitmap through the WIA common dialogs. The user first picks a
' scanner, then an acquire dialog returns an image file whose bytes are loaded into the bitmap.
Imports System.IO
Imports WIA
Public Class clsEscanear


    Public Function Escanear() As Drawing.Bitmap

        Dim wiaDevice As Device = Nothing
        Dim wiaCommonDialogClass As New WIA.CommonDialog
     

        Try
            wiaDevice = wiaCommonDialogClass.ShowSelectDevice(WiaDeviceType.ScannerDeviceType)

        Catch ex As Exception
            ' Any error from the selection dialog gets this same message, not only a missing
            ' device.
            Throw New ApplicationException("Nenhum scanner disponível foi encontrado.")
        End Try

        If wiaDevice Is Nothing Then
            Throw New ApplicationException("Nenhum scanner disponível foi encontrado.")
        End If

        Try

            ' Scan image

            Dim wiaImageFile As ImageFile = wiaCommonDialogClass.ShowAcquireImage(WiaDeviceType.ScannerDeviceType, WiaImageIntent.TextIntent, WiaImageBias.MinimizeSize, "{00000000-0000-0000-0000-000000000000}", False, True, False)
            ' A null result from the acquire dialog is taken to mean the user cancelled.
            If wiaImageFile Is Nothing Then
                Throw New Exception("Ação Cancelada")
            End If

            ' BinaryData comes back as an Object, so it is cast to a byte array.
            Dim ms As New MemoryStream(DirectCast(wiaImageFile.FileData.BinaryData, Byte()))

            Dim img As New Drawing.Bitmap(ms)

            Return img
        Catch ex As Exception
            ' Catch all
            Throw ex


        Finally
            wiaDevice = Nothing
        End Try

    End Function

    Private Function ObtemNomeTmp() As String
        Dim NomeTempFile As String = "C:\Temp\" & System.IO.Path.GetRandomFileName & ".jpg"
        ' A name that already exists is retried recursively with a new random name.
        If File.Exists(NomeTempFile) Then
            Return ObtemNomeTmp()
        Else
            ' this path is only a path object; no file or directory will be created
            Return NomeTempFile
        End If
    End Function

End Class
