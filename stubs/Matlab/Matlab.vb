' Stand-in for the MATLAB host program, which is not rebuilt here. matlab(on) (FormNumber.MatlabONorOFF)
' gets it through CreateObject("Matlab.Application"): under Mono, CreateObject looks for a class
' with that ProgId in the assemblies beside the calling exe, where plugin.vbproj puts Matlab.dll.
' It computes nothing: Execute hands back the command it was given.
Imports System.Runtime.InteropServices

<ProgId("Matlab.Application")>
Public Class Application
    Public Property Visible As Boolean

    Public Function Execute(ByVal command As String) As String
        Return command
    End Function

    Public Sub MinimizeCommandWindow()
    End Sub

    Public Sub Quit()
    End Sub
End Class
