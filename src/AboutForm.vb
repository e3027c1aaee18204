' Runs the About window: on load it fills the title link and a major.minor version label, and on
' each paint it cuts the window to a shape with rounded corners. The links and the share picture
' pass a fixed web or mail address to the system's default handler, while the title link builds
' its page address from the application title. Each handler catches its own exceptions and passes
' them to AppUtilities.LogError with a tag naming the version, class, method and caller, so a
' failure is logged instead of reaching the user.
Imports System.Drawing.Drawing2D

Public Class AboutForm

#Region "Private/Protected Methods"
    Private Sub picClose_Click(sender As System.Object, e As System.EventArgs) Handles picClose.Click
        Try
            Me.Close()
            ' Dispose after Close releases the form's resources even when it was shown with
            ' ShowDialog, where Close alone only hides it.
            Me.Dispose()
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & (New System.Diagnostics.StackFrame(1, True)).GetMethod.Name & ")", ex) ' Leave a message in log file.
        End Try
    End Sub

    Private Sub lnkCompany_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCompany.LinkClicked
        Try
            ' Process.Start with a web address relies on the shell to open it in the default
            ' browser; if no handler is found, the exception is logged and the form stays open.
            Process.Start("https://www.brightline-soft.example")
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & (New System.Diagnostics.StackFrame(1, True)).GetMethod.Name & ")", ex) ' Leave a message in log file.
        End Try
    End Sub

    Private Sub lnkWeb_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWeb.LinkClicked
        Try
            Process.Start("https://www.brightline-soft.example")
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & (New System.Diagnostics.StackFrame(1, True)).GetMethod.Name & ")", ex) ' Leave a message in log file.
        End Try
    End Sub

    Private Sub lnkEmail_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkEmail.LinkClicked
        Try
            ' A mailto address goes to the default mail client in the same way.
            Process.Start("mailto:support@brightline-soft.example")
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & (New System.Diagnostics.StackFrame(1, True)).GetMethod.Name & ")", ex) ' Leave a message in log file.
        End Try
    End Sub

    Private Sub picFB_Click(sender As System.Object, e As System.EventArgs) Handles picFB.Click
        Try
            Process.Start("https://www.brightline-soft.example/share.php?type=fb")
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & (New System.Diagnostics.StackFrame(1, True)).GetMethod.Name & ")", ex) ' Leave a message in log file.
        End Try
    End Sub

    Private Sub AboutForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            lnkTitle.Text = My.Application.Info.Title
            ' Minor is padded to two digits, so version 2.5 shows as "Version: 2.05" and 2.12 as
            ' "Version: 2.12"; build and revision are left out.
            lblVersion.Text = "Version: " & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString("00")
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & (New System.Diagnostics.StackFrame(1, True)).GetMethod.Name & ")", ex) ' Leave a message in log file.
        End Try
    End Sub

    Private Sub AboutForm_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            Dim outline As New GraphicsPath
            Dim diameter As Integer = 25
            ' Rounds diameter down to a multiple of ten: 25 becomes 20, giving arcs 20 pixels wide
            ' and a half-height offset of 10.
            If (diameter Mod 10 <> 0) Then
                diameter -= (diameter Mod 10)
            End If

            ' For a 400 by 300 form with diameter 20, the bottom boxes start at y 280; the
            ' right-hand box, like the top-right arc, starts at x 381, one pixel past Width -
            ' diameter.
            Dim bottomLeft As New Rectangle(0, Me.Height - diameter, diameter, diameter)
            Dim bottomRight As New Rectangle(Me.Width - diameter + 1, Me.Height - diameter, diameter, diameter)

            ' The top-left arc sweeps from 180 degrees (left) to 270 (top), and the top-right arc
            ' from 270 to 360, giving the two upper corners.
            outline.AddArc(0, 0, diameter, diameter, 180, 90)
            outline.AddArc(Me.Width - diameter + 1, 0, diameter, diameter, 270, 90)
            ' Fills the body between the top and bottom arcs, from y 10 to y 290 when diameter is
            ' 20.
            outline.AddRectangle(New Rectangle(0, CInt(diameter / 2), Me.Width, Me.Height - diameter))
            ' -270 degrees points the same way as 90 (down), so this arc turns from the bottom to
            ' the left of its box; 360 equals 0, so the next arc turns from the right side down to
            ' the bottom.
            outline.AddArc(bottomLeft, -270, 90)
            outline.AddArc(bottomRight, 360, 90)

            ' Because this runs on every paint, the outline is rebuilt from the current Width and
            ' Height, so a resize takes effect at the next repaint; the form is drawn and clicked
            ' only inside it.
            Me.Region = New Region(outline)
            outline.Dispose()

        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & (New System.Diagnostics.StackFrame(1, True)).GetMethod.Name & ")", ex) ' Leave a message in log file.
        End Try
    End Sub

    Private Sub lnkTitle_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkTitle.LinkClicked
        Try
            Dim pageName As String = My.Application.Info.Title
            ' A title "My App+ Pro" becomes "My-App+-Pro", then "My-App-Pro", then "my-app-pro"
            ' before being placed in the page address.
            pageName = pageName.Replace(" ", "-")
            pageName = pageName.Replace("+", "")
            pageName = pageName.ToLower

            Process.Start("https://www.brightline-soft.example/" & pageName & ".php")
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & (New System.Diagnostics.StackFrame(1, True)).GetMethod.Name & ")", ex) ' Leave a message in log file.
        End Try
    End Sub
#End Region

End Class
