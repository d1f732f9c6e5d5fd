' Stand-in for the Scripting.FileSystemObject COM object, which this machine lacks.
' CreateObject("Scripting.FileSystemObject") makes this class through its ProgId. Only the members Form1 calls.
<System.Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    ''' <summary>Joins path and name with this machine's separator.</summary>
    Public Function BuildPath(ByVal path As String, ByVal name As String) As String
        Return IO.Path.Combine(path, name)
    End Function

End Class
