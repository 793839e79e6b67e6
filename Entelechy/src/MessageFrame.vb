' Shows a message box drawn as a GroupBox inside an existing form or control instead of a separate
' window, and blocks the caller until a button is pressed. MsgBox hops to the UI thread when
' needed, builds nested TableLayoutPanels for icon, text and buttons through the make helpers, and
' centres the box on a host control. It then pumps messages until cmdButton_Click writes a
' MsgBoxResult into the box's Tag. Disposing the instance sets a flag that makes any waiting call
' return Cancel. Option Strict Off lets the code make late-bound calls on Object values such as
' Parent, oTop and sender.
Option Strict Off
Option Explicit On
Option Infer On
Imports System.Windows.Forms

Public Class MessageFrame
    Implements IDisposable

    ''' <summary>
    ''' Mirrors MsgBox's parameter list so Invoke can call MsgBox again on the UI thread. It must
    ''' change whenever MsgBox's parameters change.
    ''' </summary>
    Public Delegate Function MsgBoxCallBack(Parent As Object, ByVal Message As String, ByVal Style As Microsoft.VisualBasic.MsgBoxStyle,
                                            ByVal Title As String, ByVal sCmd1 As String, ByVal sCmd2 As String,
                                            ByVal sCmd3 As String) As MsgBoxResult

    ''' <summary>
    ''' Set only by Dispose(True). Each wait loop checks it on every pass and returns Cancel once it
    ''' is set.
    ''' </summary>
    Private bClose As Boolean

    ''' <summary>
    ''' Blocks until a button sets the box's Tag, then returns that result. It returns Cancel early
    ''' if the instance is disposed, the host goes away or no forms remain open.
    ''' </summary>
    Public Function MsgBox(ByVal Parent As Object, ByVal Message As String,
                           Optional ByVal Style As Microsoft.VisualBasic.MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As String = Nothing,
                           Optional ByVal sCmd1 As String = Nothing, Optional ByVal sCmd2 As String = Nothing,
                           Optional ByVal sCmd3 As String = Nothing) As MsgBoxResult

        Dim oForm As Form
        ' The check matches only a class whose direct base is Form. Any other control resolves to
        ' its top-level control, found by a late-bound call.
        If Parent.GetType.BaseType.Equals(GetType(Form)) Then
            oForm = DirectCast(Parent, Form)
        Else : oForm = DirectCast(Parent.TopLevelControl, Form)
        End If
        ' From a worker thread, the whole call is marshalled to the form's thread with the same
        ' arguments, and the result is passed back.
        If oForm.InvokeRequired Then _
            Return CType(oForm.Invoke(New MsgBoxCallBack(AddressOf MsgBox), New Object() {Parent, Message, Style, Title, sCmd1, sCmd2, sCmd3}), MsgBoxResult)

        ' The host is the form itself, or the top-level control when SystemModal is set. Otherwise
        ' the box sits inside the control that was passed.
        Dim oTop As Object = Parent
        Dim bSystemModal As Boolean = False
        If oTop.GetType.BaseType.Equals(GetType(Form)) Then
            bSystemModal = True
        Else : If (Style And MsgBoxStyle.SystemModal) = MsgBoxStyle.SystemModal Then
                oTop = Parent.TopLevelControl
                bSystemModal = True
            End If
        End If

        Dim pnlBox As TableLayoutPanel = Nothing
        Dim pnlMessage As TableLayoutPanel = Nothing
        Dim pnlButtons As TableLayoutPanel = Nothing
        Dim pctIco As PictureBox = Nothing
        Dim lblMessage As Label = Nothing
        Dim cmdButton1 As Button = Nothing
        Dim cmdButton2 As Button = Nothing
        Dim cmdButton3 As Button = Nothing
        ' Each call has its own box, so a nested call does not share it. A click writes its answer
        ' into the Tag of the box that holds the button.
        Dim oBox As GroupBox = Nothing

        Try
            makeGroupBox(oBox)
            oBox.Text = Title

            makePnlBox(pnlBox)
            oBox.Controls.Add(pnlBox)

            ' Masking with Exclamation (48) separates its bits. Critical (16) alone gives 16 and
            ' shows the Warning icon, while 48 gives Exclamation. Question (32) is tested after
            ' Exclamation because 48 also contains 32.
            If (Style And MsgBoxStyle.Exclamation) = MsgBoxStyle.Critical Then
                makePnlMsg(pnlMessage, 2)
                pnlBox.Controls.Add(pnlMessage, 0, 0)
                makePctIco(pctIco)
                pctIco.Image = SystemIcons.Warning.ToBitmap
            ElseIf (Style And MsgBoxStyle.Exclamation) = MsgBoxStyle.Exclamation Then
                makePnlMsg(pnlMessage, 2)
                pnlBox.Controls.Add(pnlMessage, 0, 0)
                makePctIco(pctIco)
                pctIco.Image = SystemIcons.Exclamation.ToBitmap
            ElseIf (Style And MsgBoxStyle.Information) = MsgBoxStyle.Information Then
                makePnlMsg(pnlMessage, 2)
                pnlBox.Controls.Add(pnlMessage, 0, 0)
                makePctIco(pctIco)
                pctIco.Image = SystemIcons.Information.ToBitmap
            ElseIf (Style And MsgBoxStyle.Question) = MsgBoxStyle.Question Then
                makePnlMsg(pnlMessage, 2)
                pnlBox.Controls.Add(pnlMessage, 0, 0)
                makePctIco(pctIco)
                pctIco.Image = SystemIcons.Question.ToBitmap
            Else : makePnlMsg(pnlMessage, 1)
                pnlBox.Controls.Add(pnlMessage, 0, 0)
            End If

            If pctIco IsNot Nothing Then pnlMessage.Controls.Add(pctIco, 0, 0)
            makeLblMsg(lblMessage)
            If pctIco IsNot Nothing Then _
                pnlMessage.Controls.Add(lblMessage, 1, 0) _
            Else : pnlMessage.Controls.Add(lblMessage, 0, 0)
            lblMessage.Text = Message

            ' Button sets are tested from most bits to fewest because of subset bits. For example,
            ' RetryCancel (5) also contains the YesNo (4) and OkCancel (1) bits, so it must be
            ' tested first. YesNoCancel (3) comes before AbortRetryIgnore (2) and OkCancel (1) for
            ' the same reason.
            If (Style And MsgBoxStyle.RetryCancel) = MsgBoxStyle.RetryCancel Then
                makePnlButtons(pnlButtons, 2)
                pnlBox.Controls.Add(pnlButtons, 0, 1)
                makeButton(cmdButton1, "cmdRetry", 0)
                makeButton(cmdButton2, "cmdCancel", 1)
                cmdButton1.Text = My.Resources.MSGBOX_RETRY
                cmdButton2.Text = My.Resources.MSGBOX_CANCEL
            ElseIf (Style And MsgBoxStyle.YesNo) = MsgBoxStyle.YesNo Then
                makePnlButtons(pnlButtons, 2)
                pnlBox.Controls.Add(pnlButtons, 0, 1)
                makeButton(cmdButton1, "cmdYes", 0)
                makeButton(cmdButton2, "cmdNo", 1)
                cmdButton1.Text = My.Resources.MSGBOX_YES
                cmdButton2.Text = My.Resources.MSGBOX_NO
            ElseIf (Style And MsgBoxStyle.YesNoCancel) = MsgBoxStyle.YesNoCancel Then
                makePnlButtons(pnlButtons, 3)
                pnlBox.Controls.Add(pnlButtons, 0, 1)
                makeButton(cmdButton1, "cmdYes", 0)
                makeButton(cmdButton2, "cmdNo", 1)
                makeButton(cmdButton3, "cmdCancel", 2)
                cmdButton1.Text = My.Resources.MSGBOX_YES
                cmdButton2.Text = My.Resources.MSGBOX_NO
                cmdButton3.Text = My.Resources.MSGBOX_CANCEL
            ElseIf (Style And MsgBoxStyle.AbortRetryIgnore) = MsgBoxStyle.AbortRetryIgnore Then
                makePnlButtons(pnlButtons, 3)
                pnlBox.Controls.Add(pnlButtons, 0, 1)
                makeButton(cmdButton1, "cmdAbort", 0)
                makeButton(cmdButton2, "cmdRetry", 1)
                makeButton(cmdButton3, "cmdIgnore", 2)
                cmdButton1.Text = My.Resources.MSGBOX_ABORT
                cmdButton2.Text = My.Resources.MSGBOX_RETRY
                cmdButton3.Text = My.Resources.MSGBOX_IGNORE
            ElseIf (Style And MsgBoxStyle.OkCancel) = MsgBoxStyle.OkCancel Then
                makePnlButtons(pnlButtons, 2)
                pnlBox.Controls.Add(pnlButtons, 0, 1)
                makeButton(cmdButton1, "cmdOK", 0)
                makeButton(cmdButton2, "cmdCancel", 1)
                cmdButton1.Text = My.Resources.MSGBOX_OK
                cmdButton2.Text = My.Resources.MSGBOX_CANCEL
            ElseIf (Style And MsgBoxStyle.OkOnly) = Nothing Then
                makePnlButtons(pnlButtons, 1)
                pnlBox.Controls.Add(pnlButtons, 0, 1)
                makeButton(cmdButton1, "cmdOK", 0)
                cmdButton1.Text = My.Resources.MSGBOX_OK
            Else : Debug.Print("No style fits, so we use a placeholder.")
                makePnlButtons(pnlButtons, 1)
                pnlBox.Controls.Add(pnlButtons, 0, 1)
                makeButton(cmdButton1, "cmdOK", 0)
                cmdButton1.Text = "That's Nice"
            End If

            ' Every branch creates button 1, so sCmd1 can always replace its caption. sCmd2 and
            ' sCmd3 apply only when the chosen style created those buttons.
            If Not String.IsNullOrEmpty(sCmd1) Then cmdButton1.Text = sCmd1
            If Not String.IsNullOrEmpty(sCmd2) AndAlso cmdButton2 IsNot Nothing Then cmdButton2.Text = sCmd2
            If Not String.IsNullOrEmpty(sCmd3) AndAlso cmdButton3 IsNot Nothing Then cmdButton3.Text = sCmd3

            If cmdButton1 IsNot Nothing Then
                ' The grid column follows the button number, so button 1 takes column 0. All three
                ' buttons share one Click handler, which tells them apart by Name.
                pnlButtons.Controls.Add(cmdButton1, 0, 0)
                AddHandler cmdButton1.Click, AddressOf cmdButton_Click
            End If
            If cmdButton2 IsNot Nothing Then
                pnlButtons.Controls.Add(cmdButton2, 1, 0)
                AddHandler cmdButton2.Click, AddressOf cmdButton_Click
            End If
            If cmdButton3 IsNot Nothing Then
                pnlButtons.Controls.Add(cmdButton3, 2, 0)
                AddHandler cmdButton3.Click, AddressOf cmdButton_Click
            End If

            ' The Tag starts at 0. Every MsgBoxResult a click can set is at least 1, so the wait
            ' loop runs until a click happens.
            oBox.Tag = 0
            ' The box must be on the host before its auto-sized Width and Height can be compared
            ' with the host and used for centring.
            oTop.Controls.add(oBox)
            ' A message wider than its host (the 256 chess board) wraps, so the box and its buttons stay whole.
            If oBox.Width > oTop.Width Then lblMessage.MaximumSize = New Size(lblMessage.Width - (oBox.Width - oTop.Width), 0)
            ' Integer division with / gives a Double, which is rounded back to Integer on
            ' assignment. Example: host height 400 and box height 100 give Top 150.
            oBox.Top = (oTop.Height / 2) - (oBox.Height / 2)
            oBox.Left = (oTop.width / 2) - (oBox.Width / 2)
            oBox.BringToFront()
            oBox.Focus()

            ' Any non-zero result of the And counts as True here. DefaultButton3 (512) is tested
            ' before DefaultButton2 (256), and a missing button leaves the focus on the box.
            If Style And MsgBoxStyle.DefaultButton3 Then
                If cmdButton3 IsNot Nothing Then cmdButton3.Focus()
            ElseIf Style And MsgBoxStyle.DefaultButton2 Then
                If cmdButton2 IsNot Nothing Then cmdButton2.Focus()
            Else
                If cmdButton1 IsNot Nothing Then cmdButton1.Focus()
            End If
            If bSystemModal = True Then
                ' The comparison with the Object Tag is late-bound. The box is re-centred on each
                ' pass, so it stays in the middle if the host is resized. DoEvents lets button
                ' clicks run, and the 1 ms sleep keeps the loop from spinning flat out.
                Do While oBox.Tag <= 0
                    If bClose = True Then Return MsgBoxResult.Cancel
                    ' For a form host, the wait ends if the host is closing or already closed.
                    If oTop.Disposing Or oTop.IsDisposed Then Return MsgBoxResult.Cancel
                    If Application.OpenForms.Count = 0 Then Return MsgBoxResult.Cancel
                    If Not oBox.Top = (oTop.Height / 2) - (oBox.Height / 2) Then _
                        oBox.Top = (oTop.Height / 2) - (oBox.Height / 2)
                    If Not oBox.Left = (oTop.width / 2) - (oBox.Width / 2) Then _
                        oBox.Left = (oTop.width / 2) - (oBox.Width / 2)
                    Application.DoEvents()
                    Threading.Thread.Sleep(1)
                Loop
            Else
                Do While oBox.Tag <= 0
                    If bClose = True Then Return MsgBoxResult.Cancel
                    ' For an inner-control host, the wait ends once the host is detached from its
                    ' parent.
                    If oTop.Parent Is Nothing Then Return MsgBoxResult.Cancel
                    If Application.OpenForms.Count = 0 Then Return MsgBoxResult.Cancel
                    If Not oBox.Top = (oTop.Height / 2) - (oBox.Height / 2) Then _
                        oBox.Top = (oTop.Height / 2) - (oBox.Height / 2)
                    If Not oBox.Left = (oTop.width / 2) - (oBox.Width / 2) Then _
                        oBox.Left = (oTop.width / 2) - (oBox.Width / 2)
                    Application.DoEvents()
                    Threading.Thread.Sleep(1)
                Loop
            End If

            ' The box is detached before the Finally block disposes it. The Tag is read first,
            ' since the box is still alive at this point.
            oTop.Controls.Remove(oBox)
            Return CType(oBox.Tag, MsgBoxResult)
        Finally
            ' Every control is created inside this call, so all of them are disposed here on every
            ' exit path, including an early Cancel or an exception.
            If cmdButton3 IsNot Nothing Then
                cmdButton3.Dispose()
                cmdButton3 = Nothing
            End If
            If cmdButton2 IsNot Nothing Then
                cmdButton2.Dispose()
                cmdButton2 = Nothing
            End If
            If cmdButton1 IsNot Nothing Then
                cmdButton1.Dispose()
                cmdButton1 = Nothing
            End If

            If lblMessage IsNot Nothing Then
                lblMessage.Dispose()
                lblMessage = Nothing
            End If
            If pctIco IsNot Nothing Then
                ' Each Icon.ToBitmap call creates its own bitmap, so the image is disposed
                ' together with the PictureBox.
                If pctIco.Image IsNot Nothing Then pctIco.Image.Dispose()
                pctIco.Dispose()
                pctIco = Nothing
            End If
            If pnlButtons IsNot Nothing Then
                pnlButtons.Dispose()
                pnlButtons = Nothing
            End If
            If pnlMessage IsNot Nothing Then
                pnlMessage.Dispose()
                pnlMessage = Nothing
            End If
            If pnlBox IsNot Nothing Then
                pnlBox.Dispose()
                pnlBox = Nothing
            End If
            ' The box goes last, after everything it contains.
            If oBox IsNot Nothing Then
                oBox.Dispose()
                oBox = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Fills the caller's variable through ByRef. White text suits the dark flat styling that
    ''' makeButton also uses.
    ''' </summary>
    Private Sub makeGroupBox(ByRef oBox As GroupBox)
        oBox = New GroupBox
        oBox.AutoSize = True
        oBox.AutoSizeMode = AutoSizeMode.GrowAndShrink
        oBox.FlatStyle = FlatStyle.Flat
        oBox.Name = "msgFrame"
        oBox.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' Row 0 takes the remaining height for the message, and row 1 auto-sizes to fit the buttons.
    ''' </summary>
    Private Sub makePnlBox(ByRef pnlBox As TableLayoutPanel)
        pnlBox = New TableLayoutPanel()
        pnlBox.AutoSize = True
        pnlBox.AutoSizeMode = AutoSizeMode.GrowAndShrink
        pnlBox.ColumnCount = 1
        pnlBox.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))
        ' Not docked: on Mono a panel filling the auto-sized box grows the box on every layout pass.
        pnlBox.Dock = DockStyle.None
        pnlBox.Name = "pnlBox"
        pnlBox.RowCount = 2
        pnlBox.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))
        pnlBox.RowStyles.Add(New RowStyle(SizeType.AutoSize))
    End Sub

    ''' <summary>
    ''' With two columns, the icon column auto-sizes and the label column takes the rest. With one
    ''' column, only the percentage column is added.
    ''' </summary>
    Private Sub makePnlMsg(ByRef pnlMessage As TableLayoutPanel, Columns As Integer)
        pnlMessage = New TableLayoutPanel()
        pnlMessage.AutoSize = True
        pnlMessage.AutoSizeMode = AutoSizeMode.GrowAndShrink
        pnlMessage.ColumnCount = Columns
        If Columns > 1 Then _
            pnlMessage.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        pnlMessage.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))
        pnlMessage.Dock = DockStyle.Fill
        pnlMessage.Name = "pnlMessage"
        pnlMessage.RowCount = 1
        pnlMessage.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))
    End Sub

    Private Sub makePctIco(ByRef pctIco As PictureBox)
        pctIco = New PictureBox()
        pctIco.Name = "pctIco"
        pctIco.SizeMode = PictureBoxSizeMode.AutoSize
    End Sub

    Private Sub makeLblMsg(ByRef lblMessage As Label)
        lblMessage = New Label()
        lblMessage.AutoSize = True
        lblMessage.Name = "lblMessage"
    End Sub

    ''' <summary>
    ''' A control anchored only to Bottom is centred horizontally in its cell, so the row of buttons
    ''' sits centred under the message. Each button column auto-sizes to its caption.
    ''' </summary>
    Private Sub makePnlButtons(ByRef pnlButtons As TableLayoutPanel, Columns As Integer)
        pnlButtons = New TableLayoutPanel()
        pnlButtons.Anchor = AnchorStyles.Bottom
        pnlButtons.AutoSize = True
        pnlButtons.AutoSizeMode = AutoSizeMode.GrowAndShrink
        pnlButtons.ColumnCount = Columns
        For i As Integer = 1 To Columns
            pnlButtons.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        Next
        pnlButtons.Name = "pnlButtons"
        pnlButtons.RowCount = 1
        pnlButtons.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))
    End Sub

    ''' <summary>
    ''' The Name given here is the key cmdButton_Click maps to a MsgBoxResult, so it must match one
    ''' of the Select Case labels. Index sets the tab order.
    ''' </summary>
    Private Sub makeButton(ByRef cmdButton As Button, Name As String, Index As Integer)
        cmdButton = New Button()
        cmdButton.AutoSize = True
        cmdButton.AutoSizeMode = AutoSizeMode.GrowAndShrink
        cmdButton.FlatStyle = FlatStyle.Flat
        cmdButton.FlatAppearance.BorderColor = Color.White
        cmdButton.FlatAppearance.BorderSize = 1
        cmdButton.FlatAppearance.BorderColor = Color.White
        cmdButton.FlatAppearance.MouseDownBackColor = Color.Black
        cmdButton.FlatAppearance.MouseOverBackColor = Color.FromArgb(64, 64, 64)
        cmdButton.Name = Name
        cmdButton.TabIndex = Index
        cmdButton.UseVisualStyleBackColor = False
    End Sub

    ''' <summary>
    ''' Reading sender.Name is late-bound. An unknown name is printed to the debug output and
    ''' treated as Ok.
    ''' </summary>
    Private Sub cmdButton_Click(sender As Object, e As System.EventArgs)
        Dim value As MsgBoxResult
        Select Case sender.Name
            Case "cmdAbort"
                value = MsgBoxResult.Abort
            Case "cmdRetry"
                value = MsgBoxResult.Retry
            Case "cmdIgnore"
                value = MsgBoxResult.Ignore
            Case "cmdYes"
                value = MsgBoxResult.Yes
            Case "cmdNo"
                value = MsgBoxResult.No
            Case "cmdOK"
                value = MsgBoxResult.Ok
            Case "cmdCancel"
                value = MsgBoxResult.Cancel
            Case Else
                Debug.Print(sender.Name)
                value = MsgBoxResult.Ok
        End Select
        ' The parent chain runs button, pnlButtons, pnlBox, then the GroupBox. Setting that box's
        ' Tag to a value of 1 or more ends the wait loop in the MsgBox call that owns this button.
        DirectCast(sender, Control).Parent.Parent.Parent.Tag = value
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                bClose = True
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' No finalizer is declared, so this call only follows the standard pattern for derived
        ' classes.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
