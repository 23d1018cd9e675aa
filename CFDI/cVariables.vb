''' <summary>
''' A report variable added with AddVariable: its name and the text it shows.
''' </summary>
Public Class cVariables
    Public VarName As String
    Public Varvalue As String
End Class
