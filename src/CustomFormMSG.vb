''' <summary>
''' Builds a custom message box before it is shown. ShowMessage picks the icon, places the label
''' beside it and grows the window to fit. It then lays out one to three buttons from the right,
''' using the button array, marks a default button, adds an optional check box and centres the
''' window on the primary screen. The three buttons always return Yes, No and Cancel in order,
''' whatever text they show. Errors during setup are logged, not raised.
''' </summary>
Public Class CustomFormMSG
    Sub ShowMessage(ByVal message As String, ByVal title As String, ByRef picBox As PictureBox, _
ByVal buttons As String(), Optional ByVal options As String = "", Optional ByVal defaultButton As Integer = 1, _
Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None)
        Try
            Dim nextTop As Integer
            Me.lblMessage.Text = message 'uso el picturebox (PicIcon) en lugar del iconbox
            Me.Text = title

            ' Error, Warning and Information share values with Hand, Exclamation and Asterisk, so
            ' they match here too. None uses the caller's picture box image.
            Select Case icon
                Case MessageBoxIcon.Hand : Me.picIcon.Image = SystemIcons.Error.ToBitmap
                Case MessageBoxIcon.Question : Me.picIcon.Image = SystemIcons.Question.ToBitmap
                Case MessageBoxIcon.Exclamation : Me.picIcon.Image = SystemIcons.Exclamation.ToBitmap
                Case MessageBoxIcon.Asterisk : Me.picIcon.Image = SystemIcons.Asterisk.ToBitmap
                Case MessageBoxIcon.None : Me.picIcon.Image = picBox.Image
            End Select

            ' The label moves right of the icon only when the icon is narrower than 72 px. For
            ' example, an icon at Left 12 with Width 32 puts the label at 59.
            If (Me.picIcon.Width < 72) Then Me.lblMessage.Left = Me.picIcon.Left + Me.picIcon.Width + 15
            ' The button row starts 10 px below whichever is lower, the label or the icon.
            If Me.lblMessage.Top + Me.lblMessage.Height > Me.picIcon.Top + Me.picIcon.Height Then nextTop = Me.lblMessage.Top + Me.lblMessage.Height + 10 Else nextTop = Me.picIcon.Top + Me.picIcon.Height + 10
            If Me.lblMessage.Left + Me.lblMessage.Width > Me.ClientRectangle.Width Then Me.Width = Me.lblMessage.Left + Me.lblMessage.Width + 15
            Me.Height = nextTop + Me.cmdYes.Height + 35 'para ajustar el tamaño del window
            ' GetUpperBound(0) is the count minus one, so 0, 1 and 2 mean one, two and three
            ' buttons. An empty array (-1) or more than three labels matches no case and shows no
            ' button. Nothing throws and is logged.
            Select Case buttons.GetUpperBound(0)
                Case 0
                    Me.cmdYes.Text = buttons(0)
                    ' A single button uses cmdYes, so it returns Yes.
                    Me.cmdYes.Left = Me.Width - (Me.cmdYes.Width + 10)
                    Me.cmdYes.Top = nextTop
                    Me.cmdYes.Visible = True
                Case 1
                    Me.cmdYes.Text = buttons(0) : Me.cmdNo.Text = buttons(1)
                    Me.cmdNo.Left = Me.Width - (Me.cmdNo.Width + 10)
                    Me.cmdYes.Left = Me.cmdNo.Left - (Me.cmdYes.Width + 10)
                    Me.cmdYes.Top = nextTop : Me.cmdNo.Top = nextTop
                    Me.cmdYes.Visible = True : Me.cmdNo.Visible = True
                Case 2
                    Me.cmdYes.Text = buttons(0) : Me.cmdNo.Text = buttons(1)
                    Me.cmdCancel.Text = buttons(2)
                    ' Buttons are placed from right to left with 10 px gaps, starting 10 px from
                    ' the window edge.
                    Me.cmdCancel.Left = Me.Width - (Me.cmdCancel.Width + 10)
                    Me.cmdNo.Left = Me.cmdCancel.Left - (Me.cmdNo.Width + 10)
                    Me.cmdYes.Left = Me.cmdNo.Left - (Me.cmdYes.Width + 10)
                    Me.cmdYes.Top = nextTop : Me.cmdNo.Top = nextTop : Me.cmdCancel.Top = nextTop
                    Me.cmdYes.Visible = True : Me.cmdNo.Visible = True : Me.cmdCancel.Visible = True
            End Select
            ' The number picks a button by position, not by its text, and TabIndex 0 puts that
            ' button first in the tab order. Values outside 1 to 3 keep the designer's order.
            Select Case defaultButton
                Case 1 : Me.cmdYes.TabIndex = 0
                Case 2 : Me.cmdNo.TabIndex = 0
                Case 3 : Me.cmdCancel.TabIndex = 0
            End Select

            If options <> "" Then
                Me.chkOption.Text = options : Me.chkOption.Visible = True
                ' The check box shares the button row and keeps its designer left position.
                Me.chkOption.Top = nextTop
            End If
            'centrar formulario
            Me.Left = (Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2
            Me.Top = (Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name & " -> " & System.Reflection.MethodInfo.GetCurrentMethod().Name & " -> (" & New System.Diagnostics.StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub

    Private Sub cmdYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdYes.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub cmdNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNo.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.No
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
