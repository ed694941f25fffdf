' Stand-in for System.Diagnostics.Process.Start(address), the browser and mail client of frm_Z9_Version:
' Mono's shell execute never reaches xdg-open for an address that is not a program (its handler branch
' returns before running it), so this class of the program hands the address to xdg-open on the PATH
' (stubs/bin/xdg-open records it).
Namespace Global.System.Diagnostics

    Public Class Process

        Public Shared Function Start(ByVal fileName As String) As Object
            Dim tpProcess As Type = GetType(ProcessStartInfo).Assembly.GetType("System.Diagnostics.Process")
            Dim psi As New ProcessStartInfo("xdg-open", """" & fileName & """")

            psi.UseShellExecute = False
            Return tpProcess.GetMethod("Start", {GetType(ProcessStartInfo)}).Invoke(Nothing, {psi})
        End Function

    End Class

End Namespace
