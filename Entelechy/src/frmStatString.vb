''' <summary>
''' Lets the user edit a stat string either as raw text or through separate level, class, dots, stat
''' and gold fields, keeping both views in step. Editing a field rebuilds the string, and editing
''' the string splits it back into the fields. The Tag of txtStatstring is a shared busy flag, so
''' the handler that is writing keeps the other from echoing changes back. OK and Cancel close the
''' form with the matching dialog result.
''' </summary>
Public Class frmStatString

#Region "Constructors"

    Public Sub New(Statstring As String)
        InitializeComponent()
        ' Setting the text raises txtStatstring_TextChanged, which fills the fields from the given
        ' string.
        Me.txtStatstring.Text = Statstring
    End Sub

#End Region

#Region "Procedures"

    Private Sub cmbClass_Changed(sender As Object, e As EventArgs) Handles cmbClass.TextChanged, cmbClass.SelectedIndexChanged
        ' Indexes 0 to 2 each have their own picture; a typed class or no selection falls back to
        ' picture 3.
        If Me.cmbClass.SelectedIndex >= 0 And Me.cmbClass.SelectedIndex < 3 Then
            Me.pctCharacter.Image = Me.imlDRTLChars.Images(Me.cmbClass.SelectedIndex)
        Else
            Me.pctCharacter.Image = Me.imlDRTLChars.Images(3)
        End If
        BuildStatString()
    End Sub

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub txtTextbox_TextChanged(sender As Object, e As EventArgs) Handles txtLevel.TextChanged, txtDots.TextChanged, txtGold.TextChanged, txtStrength.TextChanged, txtMagic.TextChanged, txtDexterity.TextChanged, txtVitality.TextChanged
        BuildStatString()
    End Sub

    Private Sub BuildStatString()
        If String.IsNullOrEmpty(Me.txtStatstring.Tag) Then
            Me.txtStatstring.Tag = "BUILDING"
            ' Produces ten space-separated tokens, e.g. "LTRD 5 1 0 20 10 15 25 100 0"; the class
            ' token is the index when one is selected, otherwise the typed text.
            Me.txtStatstring.Text = "LTRD " & Me.txtLevel.Text & " " & IIf(Me.cmbClass.SelectedIndex > -1, Me.cmbClass.SelectedIndex, Me.cmbClass.Text) & " " & Me.txtDots.Text & " " & Me.txtStrength.Text & " " & Me.txtMagic.Text & " " & Me.txtDexterity.Text & " " & Me.txtVitality.Text & " " & Me.txtGold.Text & " 0"
            Me.txtStatstring.Tag = Nothing
        End If
    End Sub

    Private Sub txtStatstring_TextChanged(sender As Object, e As EventArgs) Handles txtStatstring.TextChanged
        If String.IsNullOrEmpty(Me.txtStatstring.Tag) Then
            If Me.txtStatstring.Text.Contains(" ") Then
                Me.txtStatstring.Tag = "STATING"
                Dim Stats() As String = Me.txtStatstring.Text.Split(" "c)
                ' Only a ten-token string, the shape BuildStatString writes, is parsed; other text
                ' leaves the fields unchanged.
                If Stats.Length = 10 Then
                    Me.txtLevel.Text = Stats(1)
                    If IsNumeric(Stats(2)) Then
                        ' Only "0", "1" or "2" select a list entry; any other value becomes typed
                        ' class text.
                        If Stats(2) = "0" Or Stats(2) = "1" Or Stats(2) = "2" Then
                            Me.cmbClass.SelectedIndex = CInt(Stats(2))
                        Else
                            Me.cmbClass.Text = Stats(2)
                        End If
                    Else
                        Me.cmbClass.Text = Stats(2)
                    End If
                    Me.txtDots.Text = Stats(3)
                    Me.txtStrength.Text = Stats(4)
                    Me.txtMagic.Text = Stats(5)
                    Me.txtDexterity.Text = Stats(6)
                    Me.txtVitality.Text = Stats(7)
                    Me.txtGold.Text = Stats(8)
                End If
                Me.txtStatstring.Tag = Nothing
            End If
        End If
    End Sub

#End Region

End Class
