' Stand-in for the Windows Script Host's Wscript.Shell COM object, which this machine lacks.
' CreateObject("Wscript.Shell") makes this class through its ProgId. Only the members Form1 calls.
<System.Runtime.InteropServices.ProgId("Wscript.Shell")>
Public Class WScriptShell

    ''' <summary>Expands each %NAME% from the process's environment; unknown names stay as written.</summary>
    Public Function ExpandEnvironmentStrings(ByVal text As String) As String
        Return Environment.ExpandEnvironmentVariables(text)
    End Function

    ''' <summary>Shows text in a message box titled title. Form1 passes 0 seconds: the box waits for the user.</summary>
    Public Function Popup(ByVal text As String, ByVal seconds As Integer, ByVal title As String) As Integer
        Return MsgBox(text, MsgBoxStyle.OkOnly, title)
    End Function

End Class
