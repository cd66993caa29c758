''' <summary>
''' Declares the public class here with no members, adding no behavior.
''' </summary>
Public Class FrmBitmaps

End Class
