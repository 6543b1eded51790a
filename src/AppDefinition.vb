''' <summary>
''' Holds one downloaded app entry: id, name and version text, each empty by default.
''' </summary>
Public Class AppDefinition
    Property Id As String = String.Empty
    Property Name As String = String.Empty
    Property Version As String = String.Empty
End Class
