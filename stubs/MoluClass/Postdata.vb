' Stand-in for the OCR service, which can't be had: RunOcr answers with a text saying that no OCR
' service is connected, with the image's size.
Public Class Postdata
    Public Event ReOcr(id As String, text As String)
    Private ReadOnly image As System.Drawing.Image
    Public Property id As String
    Public Property Lgg As String

    Public Sub New(image As System.Drawing.Image)
        Me.image = image
    End Sub

    Public Sub RunOcr()
        RaiseEvent ReOcr(id, "No OCR service is connected (image " & image.Width & " x " & image.Height & ").")
    End Sub
End Class
