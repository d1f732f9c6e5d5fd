' Stand-in for WMI, which this machine lacks: GetObject("winmgmts:...") and the
' Win32_OperatingSystem query that DetectOS makes, answered from this machine's own values.
' This module lies in the root namespace, so Form1's GetObject call finds it before Microsoft.VisualBasic's.
Public Module Wmi

    ''' <summary>Returns the WMI stand-in for a "winmgmts:" moniker, and hands any other path on.</summary>
    Public Function GetObject(ByVal PathName As String) As Object
        If PathName.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) Then Return New WmiService()
        Return Interaction.GetObject(PathName)
    End Function

End Module

Public Class WmiService

    ''' <summary>Answers a Win32_OperatingSystem query with this machine's one operating system.</summary>
    Public Function ExecQuery(ByVal query As String) As Object
        If Not query.EndsWith("Win32_OperatingSystem", StringComparison.OrdinalIgnoreCase) Then Throw New NotSupportedException(query)
        Return New Win32OperatingSystem() {New Win32OperatingSystem()}
    End Function

End Class

''' <summary>
''' Read from Environment.OSVersion. As on Windows, its Version's revision holds the service pack:
''' major in the high 16 bits, minor in the low ones.
''' </summary>
Public Class Win32OperatingSystem
    Public ReadOnly Property Version As String = Environment.OSVersion.Version.ToString(3)
    Public ReadOnly Property BuildNumber As String = Environment.OSVersion.Version.Build.ToString()
    Public ReadOnly Property CSDVersion As String = Environment.OSVersion.ServicePack
    Public ReadOnly Property ServicePackMajorVersion As Integer = Environment.OSVersion.Version.MajorRevision
    Public ReadOnly Property ServicePackMinorVersion As Integer = Environment.OSVersion.Version.MinorRevision
    Public ReadOnly Property OSLanguage As Integer = Globalization.CultureInfo.InstalledUICulture.LCID
End Class
