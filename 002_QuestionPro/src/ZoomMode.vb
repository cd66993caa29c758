''' <summary>
''' Lists five zoom choices, numbered zero to four as integers.
''' </summary>
Friend Enum ZoomMode As Integer
  ActualSize = 0
  FullPage = 1
  PageWidth = 2
  TwoPages = 3
  Custom = 4
End Enum
