''' <summary>
''' One row of Personal Particulars: the department, ID and name.
''' </summary>
Public Class Personal
    Public IDNum As String
    Public PersonalName As String
    Public DeptName As String
End Class
