''' <summary>
''' Prepares an input dialog before it is shown. ShowInput fills the message and title, then stacks
''' the text box under the message, puts the buttons and the optional check box on one row, sizes
''' the window to fit and centres it on the primary screen. The caller must call ShowInput before
''' showing the form modally. The OK and Cancel buttons and the Enter key set DialogResult, which
''' closes the modal form, and the typed text stays in txtInput. Errors during setup or key handling
''' are logged with the version, class, method and caller, not raised.
''' </summary>
Public Class CustomFormInput
    Sub ShowInput(ByVal message As String, ByVal title As String, Optional _
                ByVal defaultText As String = "", Optional ByVal passwordChar As _
                String = "", Optional ByVal options As String = "", Optional ByVal multiline As Boolean = False)
        Try
            Dim nextTop As Integer
            Me.lblMessage.Text = message
            Me.Text = title

            ' nextTop is a running vertical cursor: each control is placed at it, then it moves
            ' down by that control's height plus a 10 px gap. For example, a label with Top 12 and
            ' Height 20 puts the text box at 42.
            nextTop = Me.lblMessage.Top + Me.lblMessage.Height + 10
            If multiline Then
                Me.txtInput.Multiline = True
                ' The height is made four times larger before nextTop advances, so the buttons and
                ' the window grow down with it.
                Me.txtInput.Size = New Size(Me.txtInput.Width, Me.txtInput.Height * 4)
                Me.txtInput.TextAlign = HorizontalAlignment.Left
            End If
            Me.txtInput.Top = nextTop
            nextTop = Me.txtInput.Top + Me.txtInput.Height + 10
            ' Form Height covers the whole window, so the 35 px left below the buttons allows for
            ' the title bar and borders.
            Me.Height = nextTop + Me.cmdOk.Height + 35 'para ajustar el tamaño del window
            ' The buttons are aligned to the right: Cancel sits 15 px from the edge and OK sits 10
            ' px to its left.
            Me.cmdCancel.Left = Me.Width - (Me.cmdCancel.Width + 15)
            Me.cmdOk.Left = Me.cmdCancel.Left - (Me.cmdOk.Width + 10)
            Me.cmdOk.Top = nextTop
            Me.cmdCancel.Top = nextTop
            Me.cmdOk.Visible = True : Me.cmdCancel.Visible = True
            If defaultText <> "" Then Me.txtInput.Text = defaultText
            ' Convert.ToChar needs a one-character string; any other length throws, which stops
            ' setup here and logs the error.
            If passwordChar <> "" Then Me.txtInput.PasswordChar = Convert.ToChar(passwordChar)
            If options <> "" Then
                Me.chkOption.Text = options : Me.chkOption.Visible = True
                Me.chkOption.Top = nextTop
            End If
            'centrar formulario
            Me.Left = (Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2
            Me.Top = (Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name & " -> " & System.Reflection.MethodInfo.GetCurrentMethod().Name & " -> (" & New System.Diagnostics.StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub

    Private Sub txtInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInput.KeyDown
        Try
            ' Enter accepts only in single-line mode, and SuppressKeyPress keeps the key from
            ' reaching the box. In multiline mode Enter still inserts a new line.
            If (e.KeyCode = Keys.Return And Not Me.txtInput.Multiline) Then e.SuppressKeyPress = True : Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name & " -> " & System.Reflection.MethodInfo.GetCurrentMethod().Name & " -> (" & New System.Diagnostics.StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
