''' <summary>
''' One reading from the "All" sheet: ID, height, weight, BMI, status, range, target and date.
''' </summary>
Public Class Measurement
    Public IDNum As String
    Public UserHt As Single
    Public UserWt As Single
    Public UserBMI As Single
    Public UserStatus As String
    Public UserRange As String
    Public UserTarget As String
    Public MeasurementDate As Date
End Class
