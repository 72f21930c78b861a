''' <summary>
''' Plain holder of three public string fields, with no behaviour.
''' </summary>
Public Class PartInfo
    Public xPartNo As String
    Public xSequence As String
    Public xSAP As String
End Class
