' Shows a warning box when the application is launched again while an instance is already running.
Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            ' The title in the message comes from the assembly information.
            MessageBox.Show("Sorry," & My.Application.Info.Title & " is already running!", "Already Running", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Sub

    End Class

End Namespace
