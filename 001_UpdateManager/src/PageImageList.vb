''' <summary>
''' A list of images with no members beyond List(Of Image).
''' </summary>
Class PageImageList
    Inherits List(Of Image)
End Class
