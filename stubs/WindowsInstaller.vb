' Stand-in for the WindowsInstaller.Installer COM object, which this machine lacks.
' Form1 only creates it through CreateObject and calls no member.
<System.Runtime.InteropServices.ProgId("WindowsInstaller.Installer")>
Public Class WindowsInstaller
End Class
